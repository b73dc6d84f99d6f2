' Handles the form's FormClosing event, including forced shutdowns, to dispose the waveform and
' FFT chart controls.
Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

    ' FormClosing イベント ハンドラ (強制終了時も含む)
    Private Sub SimMotorForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing fires before the form closes, so both charts are disposed while the form
        ' still exists.
        Call ChartWave.Dispose()
        Call ChartFFT.Dispose()
    End Sub

End Class
