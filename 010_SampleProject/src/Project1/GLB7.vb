Namespace Project1
Module GLB7

#Region "表示用"
    Public GLB_DefModelCnt As Short
    Public GLB_DefTypeCnt As Short
    Public GLB_DefStockCnt As Integer
    ''' <summary>
    ''' Arrays are declared by upper bound: GLB_DefModel holds indices 0 to 1024, while
    ''' GLB_DefTypeName and GLB_DefStock hold 0 to 64.
    ''' </summary>
    Public GLB_DefModel(1024) As TypeDefModel
    Public GLB_DefTypeName(64) As DefSettings
    Public GLB_DefStock(64) As DefSettings

#End Region

#Region "コンボボックスの設定値"

    Public Structure DefSettings
        Public Series As String
        Public SetAble As Boolean
        Public Path As String
        Public ExtFlg As Boolean

    End Structure

    Public Structure TypeDefModel
        Dim ListText As String
        Dim TypeName_Renamed As String
        Dim ModelName As String
        Dim TypeID As Short
    End Structure

#End Region

End Module
End Namespace
