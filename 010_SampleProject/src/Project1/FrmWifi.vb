Namespace Project1
''' <summary>
''' Wi-Fi settings of the drive (system parameters 18-67 to 18-104), opened from the main form's
''' retry of the communication settings once ChkRecvWifiPrm has read them. Each item is read with
''' MSDA_RecvWifiPara on load; OK sends the items that were changed with MSDA_SendWifiPara, by
''' the parameter numbers that command takes. The names shown are those of the first parameter of
''' each item in the parameter menu.
''' </summary>
Friend Class FrmWifi

    '項目：種類、送信するパラメータ番号（GLB_WifiParaX 内）
    Private ReadOnly m_Items As com.WifiParaIndex() = {com.WifiParaIndex.idxSSID, com.WifiParaIndex.idxSpec, com.WifiParaIndex.idxCountryCode,
                                                      com.WifiParaIndex.idxIPAddr, com.WifiParaIndex.idxSubNetmask, com.WifiParaIndex.idxGateway}
    Private ReadOnly m_ParaNo As Short()() = {New Short() {&H45, &H46, &H47, &H48, &H49, &H4A, &H4B, &H4C}, New Short() {67}, New Short() {103},
                                             New Short() {&H4F}, New Short() {&H53}, New Short() {&H57}}

    Private txtValue() As TextBox
    Private m_OldValue() As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim n As Integer = m_Items.Length
        Me.Text = Panaterm._MnuSeTtei_6.Text
        tlp.RowCount = n + 1
        ReDim txtValue(n - 1)
        ReDim m_OldValue(n - 1)
        For i As Integer = 0 To n - 1
            Dim lbl As New Label
            lbl.AutoSize = True
            lbl.Anchor = AnchorStyles.Left
            lbl.Text = GLB_ParaMenu(GLB_WifiParaX, m_ParaNo(i)(0)).Name
            txtValue(i) = New TextBox
            txtValue(i).Width = 220
            tlp.Controls.Add(lbl, 0, i)
            tlp.Controls.Add(txtValue(i), 1, i)
        Next
        tlp.Controls.Add(pnl, 1, n)
    End Sub

    Private Sub FrmWifi_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
        For i As Integer = 0 To m_Items.Length - 1
            Dim data As String = ""
            If MSDA_cmd.MSDA_RecvWifiPara(m_Items(i), data) Then
                m_OldValue(i) = If(data, "").TrimEnd(ChrW(0))
            Else
                m_OldValue(i) = ""
            End If
            txtValue(i).Text = m_OldValue(i)
        Next
    End Sub

    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOk.Click
        Try
            For i As Integer = 0 To m_Items.Length - 1
                If txtValue(i).Text <> m_OldValue(i) Then
                    For Each no As Short In m_ParaNo(i)
                        If Not MSDA_cmd.MSDA_SendWifiPara(m_Items(i), no, txtValue(i).Text) Then
                            MsgBox(rm.GetString("FrmWifi_FrmWifi_AmpInfo_Write_error"), vbOKOnly, Me.Text)
                            Exit Sub
                        End If
                    Next
                    m_OldValue(i) = txtValue(i).Text
                End If
            Next
        Catch ex As Exception
            '入力の形式が違う（IP アドレスの区切り等）
            MsgBox(rm.GetString("FrmWifi_FrmWifi_AmpInfo_Write_error"), vbOKOnly, Me.Text)
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>A lost connection closes the dialog the same way Cancel does.</summary>
    Public Sub ConnectError()
        CmdCancel_Click(CmdCancel, Nothing)
    End Sub
End Class
End Namespace
