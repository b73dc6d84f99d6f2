' Refreshes the FFT form's read-only condition labels and mode radio buttons from the current RD
' record. RefreshCondition formats sampling time, amplitude and offset with units chosen by
' RD.Mode, optionally re-checks the radio button for that mode, and sets the feed-forward label
' from RD.FceEnabled and RD.Fce. LblFce only becomes visible when LblAmp is visible, so LblAmp's
' visibility should be final before this is called.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Text
Imports DataGridViewNumericUpDownElements
Imports VB = Microsoft.VisualBasic
Imports System.Threading

Namespace Project1
Partial Friend Class FrmFft
    Inherits System.Windows.Forms.Form

    Private ReadOnly Property m_GainFileName() As String
        Get
            Return GLB_GetDefFilePath(DefFilePrm.FRTuning, False)
        End Get
    End Property

    Private ReadOnly Property m_UserCondFile() As String
        Get
            ' The path is rebuilt on every read from GLB_SeriesMei, so it follows the current
            ' series value.
            Return uty.UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\user.fcs5")
        End Get
    End Property

#Region "グレイアウトしていると使用できない機能の処理"
    ''' <summary>
    ''' Passing False updates only the labels and leaves the current radio selection untouched.
    ''' </summary>
    Private Sub RefreshCondition(Optional ByVal RadioModeRefresh As Boolean = True)
        Dim unitAmp As String = ""
        Dim unitOff As String = ""

        '周波数のサンプリング時間
        LblSmp.Text = RD.Smp.ToString("0")

        '振幅と振動中心
        If RD.Mode = 0 Then
            ' The count check guards indexes 3 and 4; without GainFlg or enough entries the units
            ' stay empty and fall back to the resource defaults.
            If GainFlg AndAlso GLB_FftTuningInformationCount >= 5 Then
                unitAmp = GLB_FftTuningInformation(3).Value
                unitOff = GLB_FftTuningInformation(4).Value
            End If

            If unitAmp = "" Then unitAmp = rm.GetString("FrmFFT_FrmFFT_LblAmp_Unit_0").ToString
            If unitOff = "" Then unitOff = rm.GetString("FrmFFT_FrmFFT_LblOff_Unit_0").ToString

            ' The unit is appended as plain text after the formatted value, so characters such as
            ' "%", "0", "#" or "." in it are shown literally.
            LblAmp.Text = RD.Amp.ToString("0") & unitAmp
            LblOff.Text = RD.Off.ToString("0") & unitOff
        Else
            ' Every mode except 0 shows RD.Trq rather than RD.Amp, with mode-1 units on both
            ' labels.
            LblAmp.Text = RD.Trq.ToString("0") + rm.GetString("FrmFFT_FrmFFT_LblAmp_Unit_1").ToString
            LblOff.Text = RD.Off.ToString("0") + rm.GetString("FrmFFT_FrmFFT_LblOff_Unit_1").ToString
        End If

        If RadioModeRefresh Then
            'モードに応じてRadioBottonを変更する
            Select Case RD.Mode
                Case 1
                    RadioMode1.Checked = True
                    RadioMode1.Select()

                Case 2
                    RadioMode2.Checked = True
                    RadioMode2.Select()

                Case 3
                    ' A hidden RadioMode3 leaves the previous selection as it was, with no
                    ' fallback to RadioMode0.
                    If RadioMode3.Visible Then
                        RadioMode3.Checked = True
                        RadioMode3.Select()
                    End If

                Case Else
                    RadioMode0.Checked = True
                    RadioMode0.Select()

            End Select
        End If

        ' When feed-forward is disabled, LblFce.Text keeps its old value. Any Fce other than 1
        ' shows OFF.
        If RD.FceEnabled Then                  'フィードフォワード 有効／無効
            If RD.Fce = 1 Then
                LblFce.Text = rm.GetString("FrmFFT_FrmFFT_LblFce_ON").ToString
            Else
                LblFce.Text = rm.GetString("FrmFFT_FrmFFT_LblFce_OFF").ToString
            End If
        End If

        'フィードフォワードの有効／無効でLblFce.VisibleとLbl1.Visibleの状態を切り替える
        _Lbl1_0.Visible = RD.FceEnabled

        '結果表示がTRUEのときだけLblFce.Visibleを復帰させる
        If LblAmp.Visible Then
            LblFce.Visible = RD.FceEnabled
        Else
            LblFce.Visible = False
        End If
    End Sub

#End Region

End Class
End Namespace
