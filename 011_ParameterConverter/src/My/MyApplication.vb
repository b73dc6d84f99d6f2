' Holds the application-wide file objects and handles startup. At startup it warns when the loaded
' runtime is older than the one the assembly targets. It then picks the UI culture from a per-user
' registry value, storing the system UI culture there on first run. ReStartForm and SetUICulture
' switch culture later, saving the choice and rebuilding the main form so its resources reload in
' the new language.
Namespace My
Partial Class MyApplication
    Private Const REG_PATH_PANATERM As String = "Software\Lorvolin Industry\MINAS\PANATERM"
    Private Const REG_KEY_UICULTURE As String = "UICulture"

    ''' <summary>
    ''' Created once with the application and reachable from any form through My.Application, so
    ''' loaded definition and parameter data outlive form restarts.
    ''' </summary>
    Public m_a4_def_file As A4DefFile = New A4DefFile()
    Public m_a4_param_file As A4ParamFile = New A4ParamFile()

    Public m_a5_def_file As A5DefFile = New A5DefFile()
    Public m_a5_param_file As A5ParamFile = New A5ParamFile()

    ''' <summary>
    ''' Second main-form instance used by ReStartForm. It is Nothing whenever the default instance
    ''' is the one on screen.
    ''' </summary>
    Public m_form2 As FrmMain


#Region "スタートアップ処理"

    ''' <summary>
    ''' アプリケーション開始時処理
    ''' </summary>
    ''' <remarks>Startup Event</remarks>
    Public Sub StartUp() Handles MyBase.Startup
        Dim strBuf As String

        'バージョン情報
        Try
            'Net Framework Version の取得
            strBuf = System.Reflection.Assembly.GetExecutingAssembly.ImageRuntimeVersion()
            ' Val stops at the second dot, so "v4.0.30319" becomes 4.0 and only major and minor
            ' are compared. A mismatch only warns and does not stop startup.
            Dim verVB As Double = Microsoft.VisualBasic.Val(strBuf.Replace("v", ""))
            Dim verRunTime As Double = Microsoft.VisualBasic.Val(System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion.Replace("v", ""))
            'バージョン比較Version
            If verVB > verRunTime Then
                ' インストールされている環境バージョンが必要なバージョンに追い付かない場合
                Dim msg As String = "".ToString & _
                    ".NET Framework RunTime ver." & strBuf & "Not installed !".ToString
                MsgBox(msg, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' Any failure here returns before the culture setup, leaving the thread's default UI
            ' culture.
            Return
        End Try

        'UICulture設定
        Try
            ' The key is opened writable because a missing value is filled in below. A missing key
            ' is created and then reopened.
            Dim mySubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_PATH_PANATERM, True)
            If mySubKey Is Nothing Then
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_PATH_PANATERM).Close()
                mySubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_PATH_PANATERM, True)
            End If

            Dim culture_name As String = mySubKey.GetValue(REG_KEY_UICULTURE, "").ToString()
            If culture_name = "" Then
                culture_name = System.Threading.Thread.CurrentThread.CurrentUICulture.Name
                mySubKey.SetValue(REG_KEY_UICULTURE, culture_name)
            End If

            mySubKey.Close()

            ' InStr returns 0 when the text is absent, so the name is kept if it contains any of
            ' the four language prefixes anywhere; "fr-FR", for example, becomes "en-US". This
            ' fallback applies to the thread only and is not written back to the registry.
            If InStr(culture_name, "en-") <= 0 And InStr(culture_name, "ja-") <= 0 And InStr(culture_name, "zh-") <= 0 And InStr(culture_name, "ko-") <= 0 Then
                culture_name = "en-US"
            End If

            ' Passing False makes the culture ignore the user's overridden regional settings.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(culture_name, False)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

#Region "UICulture制御関数"

    ''' <summary>
    ''' Resources are read when a form is built, so a new form is created under the new culture.
    ''' FrmMain and m_form2 take turns.
    ''' </summary>
    Public Sub ReStartForm(culture_name As String)
        SetUICulture(culture_name)

        If m_form2 Is Nothing Then
            m_form2 = New FrmMain()
            ' The new form opens at the old one's position and is shown before the old one is
            ' closed.
            m_form2.Location = My.Forms.FrmMain.Location
            m_form2.Show()

            My.Forms.FrmMain.Close()
            My.Forms.FrmMain.Dispose()

            ' With the default instance set to Nothing, the next My.Forms.FrmMain access builds a
            ' fresh form under the current culture.
            My.Forms.FrmMain = Nothing
        Else
            ' Because the default instance was set to Nothing on the previous switch, this access
            ' builds a new FrmMain under the culture just set.
            My.Forms.FrmMain.Location = m_form2.Location
            My.Forms.FrmMain.Show()

            m_form2.Close()
            m_form2.Dispose()
            m_form2 = Nothing
        End If
    End Sub

    Public Sub SetUICulture(culture_name As String)
        ' An invalid name throws here, before anything is written. Nothing in this method catches
        ' the exception, so it reaches the caller.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(culture_name, False)
        Dim mySubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_PATH_PANATERM, True)
        If mySubKey Is Nothing Then
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_PATH_PANATERM).Close()
            mySubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_PATH_PANATERM, True)
        End If

        ' Stored so that StartUp applies the same culture on the next launch.
        mySubKey.SetValue(REG_KEY_UICULTURE, culture_name)

        mySubKey.Close()

    End Sub

#End Region

End Class
End Namespace
