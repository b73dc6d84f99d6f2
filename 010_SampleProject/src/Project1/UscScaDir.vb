' A wizard step with two choices, each shown as a radio button beside a picture, plus an optional
' live monitor area. The constructor runs setup only for panel number 14. That setup loads the
' option texts and up to two monitor entries from the global wizard tables, then switches to the
' second image set. For any other panel number tlpStep is hidden and Monitor does nothing. Picking
' a choice records its index and raises SelectChanged. Monitor shows amplifier values minus an
' offset kept in each value label's Tag, and chkReset sets or removes that offset.
Namespace Project1
Public Class UscScaDir
    Private m_PanelNo As Integer
    Private m_SelectNo As Integer
    ''' <summary>
    ''' Starts False, so the ScaleType = True assignment at the end of SetDefine counts as a change
    ''' and loads ImageName1 into the pictures.
    ''' </summary>
    Private m_ScaleType As Boolean = False
    Public Event SelectChanged(ByVal panel_no As Integer)
    Private rbl() As RadioButton
    Private pbl() As PictureBox
    ''' <summary>
    ''' Highest valid index into rbl and pbl, which is 1 for two buttons; loops run from 0 to this
    ''' value inclusive.
    ''' </summary>
    Private m_memmax As Integer
    Private ImageName0() As String
    Private ImageName1() As String
    Private Mon1No As Integer
    Private Mon2No As Integer

    Public ReadOnly Property PanelNo As Integer
        Get
            Return Me.m_PanelNo
        End Get
    End Property
    Public ReadOnly Property SelectNo As Integer
        Get
            Return Me.m_SelectNo
        End Get
    End Property
    Public Property ScaleType As Boolean
        Get
            Return Me.m_ScaleType
        End Get
        Set(value As Boolean)
            ' Images reload only when the value actually changes, so assigning the current value
            ' does nothing.
            If (value <> Me.m_ScaleType) Then
                If (value) Then
                    Me.SetScaleType(Me.ImageName1)
                Else
                    Me.SetScaleType(Me.ImageName0)
                End If
                Me.m_ScaleType = value
            End If
        End Set
    End Property


    Private Sub InitControl()
        rbl = New RadioButton() {Me.RadioButton1, Me.RadioButton2}
        pbl = New PictureBox() {Me.PictureBox1, Me.PictureBox2}
        m_memmax = rbl.Length - 1
    End Sub
    ''' <summary>
    ''' Its result decides whether the constructor goes on to InitControl and SetDefine, so only
    ''' panel 14 gets a working step.
    ''' </summary>
    Private Function SetPanelDefine() As Boolean
        Dim fn As Boolean = False

        Select Case (m_PanelNo)
            Case 14
                Me.ImageName0 = New String() {"ScaDir10.png", "ScaDir20.png"}
                Me.ImageName1 = New String() {"ScaDir11.png", "ScaDir21.png"}
                fn = True
        End Select
        Return fn
    End Function


    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        InitializeComponent()
        Dim fn As Boolean = False

        Me.m_PanelNo = no
        If (Me.SetPanelDefine()) Then
            Me.InitControl()
            fn = Me.SetDefine()
        End If
        If (fn) Then
            ' The monitor area is shown only when setup succeeded, the caller is online and a
            ' first monitor entry was found.
            If (fOnline And Me.Mon1No >= 0) Then
                Me.Panel4.Visible = True
            Else
                Me.Panel4.Visible = False
            End If
        Else
            Me.tlpStep.Visible = False
        End If
    End Sub
    Private Function SetDefine() As Boolean
        Dim no As Integer
        Dim no1 As Integer = -1
        Dim no2 As Integer = -1
        Dim no3 As Integer = -1


        Dim fn As Boolean = False
        Try
            'Check
            For no = 0 To GLB_WizardStringCount - 1
                ' The first row whose panel number matches is used; any later matching rows are
                ' ignored.
                If (GLB_WizardString(no).p_no = m_PanelNo) Then
                    no1 = no
                    Exit For
                End If
            Next
            If no1 < 0 Then Exit Try

            For no = 0 To m_memmax
                rbl(no).Text = GLB_WizardString(no1).sel_name(no)
                If (rbl(no).Text = "") Then
                    ' An empty option text hides the button's parent container, not just the
                    ' button.
                    rbl(no).Parent.Visible = False
                End If
            Next
            'Message
            lblMessage.Text = GLB_WizardString(no1).sel_name(no)
            If (lblMessage.Text = "") Then
                lblMessage.Visible = False
            End If
            'ChangeCheck
            For no = 0 To GLB_WizardMonitorCount - 1
                If (GLB_WizardMonitor(no).p_no = m_PanelNo) Then
                    If no2 < 0 Then
                        no2 = no
                    Else
                        no3 = no
                        Exit For
                    End If
                End If
            Next
            If no2 >= 0 Then
                Me.Mon1No = GLB_WizardMonitor(no2).mon_no
                lblMonInfo.Text = GLB_WizardMonitor(no2).mon_info
                lblMon1Name.Text = GLB_WizardMonitor(no2).mon_name
            Else
                Mon1No = -1
            End If
            ' The Tag holds the offset that Monitor subtracts from the live value; zero means raw
            ' values are shown.
            lblMon1Val.Tag = 0
            If no3 >= 0 Then
                Me.Mon2No = GLB_WizardMonitor(no3).mon_no
                lblMon2Name.Text = GLB_WizardMonitor(no3).mon_name
            Else
                Mon2No = -1
                lblMon2Name.Visible = False
                lblMon2Val.Visible = False
            End If
            lblMon2Val.Tag = 0
            'Check
            lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text")
            chkReset.Text = rm.GetString("FrmWizard_UscScaDivRat_chkReset_Text")
            'Syncro
            ScaleType = True

            ' Reached only if nothing above threw; any exception is traced and False is returned,
            ' which hides tlpStep.
            fn = True
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try
        Return fn
    End Function

    ''' <summary>
    ''' Each file is copied into a new Bitmap, so the file is released when the loaded image is
    ''' disposed. The old image is disposed only after it has been replaced. An empty path leaves
    ''' the current picture unchanged, and a shorter name array stops the loop early.
    ''' </summary>
    Private Sub SetScaleType(ByRef imgName() As String)
        Dim path As String = ""
        Dim no As Integer
        For no = 0 To Me.m_memmax
            If (imgName.Length <= no) Then Exit For
            path = GLB_GetImgFilePath(imgName(no))
            If (path <> "") Then
                Dim old As Image = pbl(no).Image
                Using img As Image = Image.FromFile(path)
                    pbl(no).Image = New Bitmap(img)
                End Using
                If old IsNot Nothing Then old.Dispose()
            End If
        Next
    End Sub

    Public Sub Monitor(ByRef fOnline As Boolean)
        If (Me.tlpStep.Visible) Then
            If (Me.Mon1No >= 0) Then
                If (fOnline) Then

                    ' Example: an amplifier value of 125 with a Tag of 120 shows 5.
                    lblMon1Val.Text = CStr(GLB_Amplifier(Mon1No).Value - lblMon1Val.Tag)
                    If (Mon2No >= 0) Then
                        lblMon2Val.Text = CStr(GLB_Amplifier(Mon2No).Value - lblMon2Val.Tag)
                    End If

                End If
                ' Panel4 is toggled and redrawn only when its visibility differs from the online
                ' flag.
                If (Me.Panel4.Visible <> fOnline) Then
                    Me.Panel4.Visible = fOnline
                    Me.Panel4.Refresh()
                End If
            End If
        End If
    End Sub


    Public Sub RadioButton_Checked(ByRef index As Integer)
        ' An index past the last button, or one whose button is hidden, falls back to the first
        ' button if that one is visible.
        If (index <= m_memmax AndAlso rbl(index).Visible) Then

            rbl(index).Checked = True
        ElseIf (Me.RadioButton1.Visible) Then
            Me.RadioButton1.Checked = True
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged

        Dim rb As RadioButton = TryCast(sender, RadioButton)
        ' The handler unchecks the other buttons itself. Those uncheck events re-enter here with
        ' Checked False and are ignored, so SelectChanged is raised once per selection.
        If (rb IsNot Nothing AndAlso rb.Checked) Then
            Dim no As Integer
            Dim fOk As Boolean
            For no = 0 To m_memmax
                fOk = rb.Equals(rbl(no))
                Call UTY_ChangeControlColor(rbl(no), fOk)
                If (fOk) Then
                    m_SelectNo = no
                Else
                    rbl(no).Checked = False
                End If
            Next
            RaiseEvent SelectChanged(Me.m_PanelNo)
        End If
    End Sub

    Private Sub PictureBox_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click, PictureBox2.Click
        Dim pb As PictureBox = TryCast(sender, PictureBox)
        If (pb IsNot Nothing) Then
            Dim no As Integer
            For no = 0 To m_memmax
                If (pb.Equals(pbl(no))) Then
                    ' Checking the matching button routes the selection through
                    ' RadioButton_CheckedChanged.
                    rbl(no).Checked = True
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub chkReset_CheckedChanged(sender As Object, e As EventArgs) Handles chkReset.CheckedChanged
        Dim chk As CheckBox = TryCast(sender, CheckBox)
        If (chk IsNot Nothing) Then
            If (chk.Checked) Then
                Me.chkReset.BackColor = SystemColors.GradientActiveCaption
                ' Example: with the display at 120, checking stores 120 as the offset and shows 0.
                ' A later amplifier value of 125 then displays as 5, and unchecking shows 5 + 120
                ' = 125 with the offset cleared.
                lblMon1Val.Tag = CInt(lblMon1Val.Text)
                lblMon1Val.Text = CStr(0)
                lblMon2Val.Tag = CInt(lblMon2Val.Text)
                lblMon2Val.Text = CStr(0)
            Else
                Me.chkReset.BackColor = SystemColors.Control
                lblMon1Val.Text = (CInt(lblMon1Val.Text) + lblMon1Val.Tag).ToString
                lblMon1Val.Tag = 0
                lblMon2Val.Text = (CInt(lblMon2Val.Text) + lblMon2Val.Tag).ToString
                lblMon2Val.Tag = 0
            End If
        End If
    End Sub
End Class
End Namespace
