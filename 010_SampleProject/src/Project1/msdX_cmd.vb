' Declares the shared module-level object array GLB_PromptBuf for use across Project1.
Imports BlockEditor2
Imports DataGridViewNumericUpDownElements
Imports Lorvolin.Eighty.SoftwareName
Imports MotorAutoSetup
Namespace Project1
Module msdX_cmd
    Public GLB_PromptBuf(&H320) As Object  '保存原型ini中所有最大為800共計801條件關聯信息
End Module
End Namespace
