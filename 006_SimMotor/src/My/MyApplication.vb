Namespace My
    ''' <summary>
    ''' SimMotorForm is the main form. The language menu re-creates it under the chosen UI culture.
    ''' </summary>
    Partial Friend Class MyApplication

        Public m_form2 As SimMotorForm

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SimMotor.SimMotorForm
        End Sub

        ''' <summary>
        ''' Resources are read when a form is built, so a new form is created under the new culture.
        ''' SimMotorForm and m_form2 take turns; the new form is shown before the old one closes.
        ''' </summary>
        Public Sub ReStartForm(culture_name As String)
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(culture_name, False)

            If m_form2 Is Nothing Then
                m_form2 = New SimMotorForm()
                m_form2.Location = My.Forms.SimMotorForm.Location
                m_form2.Show()

                My.Forms.SimMotorForm.Close()
                My.Forms.SimMotorForm.Dispose()
                My.Forms.SimMotorForm = Nothing
            Else
                My.Forms.SimMotorForm.Location = m_form2.Location
                My.Forms.SimMotorForm.Show()

                m_form2.Close()
                m_form2.Dispose()
                m_form2 = Nothing
            End If
        End Sub
    End Class
End Namespace
