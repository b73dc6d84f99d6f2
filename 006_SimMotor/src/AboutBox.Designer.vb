<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelLibName As System.Windows.Forms.Label
    Friend WithEvents LabelLibVersion As System.Windows.Forms.Label
    Friend WithEvents LabelLibCopyright As System.Windows.Forms.Label
    Friend WithEvents LinkLabelLibUrl As System.Windows.Forms.LinkLabel
    Friend WithEvents OKButton As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutBox))
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.LinkLabelLibUrl = New System.Windows.Forms.LinkLabel()
        Me.LabelLibVersion = New System.Windows.Forms.Label()
        Me.LabelLibCopyright = New System.Windows.Forms.Label()
        Me.LabelLibName = New System.Windows.Forms.Label()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelCompanyName = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel
        '
        resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
        Me.TableLayoutPanel.Controls.Add(Me.LinkLabelLibUrl, 0, 8)
        Me.TableLayoutPanel.Controls.Add(Me.LabelLibVersion, 0, 6)
        Me.TableLayoutPanel.Controls.Add(Me.LabelLibCopyright, 0, 7)
        Me.TableLayoutPanel.Controls.Add(Me.LabelLibName, 0, 5)
        Me.TableLayoutPanel.Controls.Add(Me.LabelProductName, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.LabelVersion, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.LabelCopyright, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.LabelCompanyName, 0, 3)
        Me.TableLayoutPanel.Controls.Add(Me.OKButton, 0, 9)
        Me.TableLayoutPanel.Controls.Add(Me.Label1, 0, 4)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        '
        'LinkLabelLibUrl
        '
        resources.ApplyResources(Me.LinkLabelLibUrl, "LinkLabelLibUrl")
        Me.LinkLabelLibUrl.LinkColor = System.Drawing.SystemColors.Control
        Me.LinkLabelLibUrl.Name = "LinkLabelLibUrl"
        Me.LinkLabelLibUrl.TabStop = True
        '
        'LabelLibVersion
        '
        resources.ApplyResources(Me.LabelLibVersion, "LabelLibVersion")
        Me.LabelLibVersion.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelLibVersion.Name = "LabelLibVersion"
        '
        'LabelLibCopyright
        '
        resources.ApplyResources(Me.LabelLibCopyright, "LabelLibCopyright")
        Me.LabelLibCopyright.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelLibCopyright.Name = "LabelLibCopyright"
        '
        'LabelLibName
        '
        resources.ApplyResources(Me.LabelLibName, "LabelLibName")
        Me.LabelLibName.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelLibName.Name = "LabelLibName"
        '
        'LabelProductName
        '
        resources.ApplyResources(Me.LabelProductName, "LabelProductName")
        Me.LabelProductName.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelProductName.Name = "LabelProductName"
        '
        'LabelVersion
        '
        resources.ApplyResources(Me.LabelVersion, "LabelVersion")
        Me.LabelVersion.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelVersion.Name = "LabelVersion"
        '
        'LabelCopyright
        '
        resources.ApplyResources(Me.LabelCopyright, "LabelCopyright")
        Me.LabelCopyright.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelCopyright.Name = "LabelCopyright"
        '
        'LabelCompanyName
        '
        resources.ApplyResources(Me.LabelCompanyName, "LabelCompanyName")
        Me.LabelCompanyName.MaximumSize = New System.Drawing.Size(0, 16)
        Me.LabelCompanyName.Name = "LabelCompanyName"
        '
        'OKButton
        '
        resources.ApplyResources(Me.OKButton, "OKButton")
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Name = "OKButton"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'AboutBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.OKButton
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
