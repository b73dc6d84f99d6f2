Namespace Project1
Partial Class Panaterm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#Region "Windows フォーム デザイナで必要です"
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    Private components As System.ComponentModel.IContainer
    Public WithEvents MnuSeTteiOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSyuuRyou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuHyouji_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuWin_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuWin_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuWin_2 As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
End Namespace
