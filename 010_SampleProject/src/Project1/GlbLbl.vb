Namespace Project1
Module GlbLbl
#Region "Constants"
#Region "Constants which defines indices of Label"
    Public Const LBL_POMTGT As Int16 = 0
    Public Const LBL_POM As Int16 = 1
#End Region
#End Region

#Region "Variables"
    ''' <summary>
    ''' Visual Basic array bounds are inclusive, so this holds 31 by 31 strings, indexed 0 to 30.
    ''' </summary>
    Public GLB_LblTxt(30, 30) As String
#End Region

End Module
End Namespace
