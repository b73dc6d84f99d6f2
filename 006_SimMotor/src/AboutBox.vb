Public NotInheritable Class AboutBox

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Dim applicationTitle As String
        ' An empty assembly title falls back to the assembly name without its extension.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' The font comes from the shared AppFonts cache, so this form must not dispose it.
        Me.Font = AppFonts.MiddleFont()
        Me.Text = applicationTitle
        ' Initialize all of the text displayed on the About Box.

        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Try
            ' Only the file's version resource is read; the DLL is not loaded. A missing or
            ' unreadable file lands in the Catch.
            Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\ZedGraph.dll")
            Me.LabelLibVersion.Text = String.Format("Version {0}", info.FileVersion)
            Me.LabelLibCopyright.Text = String.Format("{0}", info.LegalCopyright)
        Catch ex As System.Exception
            Me.LabelLibVersion.Text = "Not Found"
            Me.LabelLibCopyright.Text = ""
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub LinkLabelLibUrl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelLibUrl.LinkClicked
        ' Change the color of the link text by setting LinkVisited
        ' to True.
        Me.LinkLabelLibUrl.LinkVisited = True
        ' Call the Process.Start method to open the default browser
        ' with a URL:
        Try
            ' The link target is the label's own text; any failure to start it is ignored.
            System.Diagnostics.Process.Start(Me.LinkLabelLibUrl.Text)
        Catch ex As System.Exception
        End Try
    End Sub
End Class
