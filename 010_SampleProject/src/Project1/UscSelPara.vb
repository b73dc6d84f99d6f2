Namespace Project1
''' <summary>
''' セットアップウィザード：パラメータの読込元を選ぶパネル（4 択、表示文字は定義ファイルの
''' パネル 0 の sel_name）
''' </summary>
Public Class UscSelPara
    Inherits UscSel4

    ''' <summary>
    ''' Values 0 to 3 name this panel's four choices, one per choice.
    ''' </summary>
    Public Enum SelectType
        ReadDriver = 0
        ReadInitial = 1
        ReadFile = 2
        ReadDefault = 3
    End Enum

    ''' <summary>
    ''' Both arguments pass unchanged to the UscSel4 constructor, and the class adds no state.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        MyBase.New(no, fOnline)
    End Sub

End Class
End Namespace
