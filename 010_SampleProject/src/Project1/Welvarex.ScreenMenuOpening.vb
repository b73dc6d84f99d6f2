' Updates which menu items are enabled each time the _MnuHyouji_Oya_0 dropdown is about to open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles DropDownOpening rather than Click, so item states are set before the dropdown
    ''' appears.
    ''' </summary>
    Private Sub _MnuHyouji_Oya_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _MnuHyouji_Oya_0.DropDownOpening
        MnuHyoujiEnable(Me)
    End Sub
End Class
End Namespace
