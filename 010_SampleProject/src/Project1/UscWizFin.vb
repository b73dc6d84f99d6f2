Namespace Project1
''' <summary>
''' セットアップウィザード：終了後の操作を選ぶパネル（4 択、表示文字は定義ファイルの
''' パネル 18 の sel_name）
''' </summary>
Public Class UscWizFin
    Inherits UscSel4

    ''' <summary>
    ''' Values 0 to 3 name this panel's four choices, one per choice.
    ''' </summary>
    Public Enum SelectType
        Finish = 0
        FitGain = 1
        AutoTuning = 2
        Parameter = 3
    End Enum

    ''' <summary>
    ''' Both arguments pass unchanged to UscSel4, and no other setup happens here.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        MyBase.New(no, fOnline)
    End Sub

End Class
End Namespace
