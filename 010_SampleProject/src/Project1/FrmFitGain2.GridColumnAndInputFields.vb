Namespace Project1
Partial Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so a method in this class with a Handles clause on one of these columns
    ''' stays attached even when a new column instance is assigned to the field.
    ''' </summary>
    Friend WithEvents dgvCSelect As DataGridViewCheckBoxColumn
    Friend WithEvents dgvCSuggest As DataGridViewTextBoxColumn
    Friend WithEvents dgvCRigidity As DataGridViewTextBoxColumn
    Friend WithEvents dgvCMode As DataGridViewTextBoxColumn
    Friend WithEvents dgvCPattern As DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex1 As DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex2 As DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex3 As DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex4 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Step 5 controls form four numbered sets, each with Index, LimCond, LimVal, Ext and Sort; the
    ''' declarations mix the sets, so match controls by their trailing digit, not by position.
    ''' </summary>
    Friend WithEvents cobStep5_Ext4 As ComboBox
    Friend WithEvents cobStep5_LimCond4 As ComboBox
    Friend WithEvents cobStep5_Sort4 As ComboBox
    ''' <summary>
    ''' NumericUpDown holds a Decimal value kept within its Minimum and Maximum, unlike the combo
    ''' boxes in the same set.
    ''' </summary>
    Friend WithEvents nudStep5_LimVal4 As NumericUpDown
    Friend WithEvents cobStep5_Index4 As ComboBox
    Friend WithEvents cobStep5_Index3 As ComboBox
    Friend WithEvents cobStep5_LimCond3 As ComboBox
    Friend WithEvents nudStep5_LimVal3 As NumericUpDown
    Friend WithEvents cobStep5_Ext3 As ComboBox
    Friend WithEvents cobStep5_Sort3 As ComboBox
    Friend WithEvents cobStep5_Index2 As ComboBox
    Friend WithEvents cobStep5_Ext1 As ComboBox
    Friend WithEvents cobStep5_LimCond1 As ComboBox
    Friend WithEvents cobStep5_Sort1 As ComboBox
    Friend WithEvents nudStep5_LimVal1 As NumericUpDown
    Friend WithEvents cobStep5_Index1 As ComboBox
    Friend WithEvents cobStep5_Ext2 As ComboBox
    Friend WithEvents cobStep5_LimCond2 As ComboBox
    Friend WithEvents cobStep5_Sort2 As ComboBox
    Friend WithEvents nudStep5_LimVal2 As NumericUpDown
    ''' <summary>
    ''' nudStep4_EndRigidity is declared among the step 1 inputs, so group these fields by their
    ''' Step prefix, not by their order.
    ''' </summary>
    Friend WithEvents cobStep1_Search As ComboBox
    Friend WithEvents cobStep1_Mach As ComboBox
    Friend WithEvents cobStep1_Mode As ComboBox
    Friend WithEvents nudStep4_EndRigidity As NumericUpDown
    Friend WithEvents nudStep1_Level As NumericUpDown
    Friend WithEvents nudStep1_INP As NumericUpDown
    Friend WithEvents cobStep2_Rotary As ComboBox
    Friend WithEvents cobStep2_Move As ComboBox
    Friend WithEvents nudStep2_AccTime As NumericUpDown
    Friend WithEvents nudStep2_Velocity As NumericUpDown
    Friend WithEvents nudStep4_Rotary As NumericUpDown
    Friend WithEvents cobStep4_Move As ComboBox
End Class
End Namespace
