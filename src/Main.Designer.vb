<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.InstalledVerLabel = New System.Windows.Forms.Label
        Me.InstalledBuildLabel = New System.Windows.Forms.Label
        Me.LatestBuildLabel = New System.Windows.Forms.Label
        Me.InstalledVer = New System.Windows.Forms.Label
        Me.InstalledBuild = New System.Windows.Forms.Label
        Me.LatestBuild = New System.Windows.Forms.Label
        Me.StatusBox = New System.Windows.Forms.TextBox
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripExit = New System.Windows.Forms.ToolStripMenuItem
        Me.DownloadStatusLabel = New System.Windows.Forms.Label
        Me.CheckButton = New System.Windows.Forms.Button
        Me.MainToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChromiumLogo = New System.Windows.Forms.PictureBox
        Me.TrayContextMenu.SuspendLayout()
        CType(Me.ChromiumLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InstalledVerLabel
        '
        Me.InstalledVerLabel.AutoSize = True
        Me.InstalledVerLabel.Location = New System.Drawing.Point(12, 20)
        Me.InstalledVerLabel.Name = "InstalledVerLabel"
        Me.InstalledVerLabel.Size = New System.Drawing.Size(136, 13)
        Me.InstalledVerLabel.TabIndex = 0
        Me.InstalledVerLabel.Text = "Installed Chromium Version:"
        '
        'InstalledBuildLabel
        '
        Me.InstalledBuildLabel.AutoSize = True
        Me.InstalledBuildLabel.Location = New System.Drawing.Point(115, 40)
        Me.InstalledBuildLabel.Name = "InstalledBuildLabel"
        Me.InstalledBuildLabel.Size = New System.Drawing.Size(33, 13)
        Me.InstalledBuildLabel.TabIndex = 1
        Me.InstalledBuildLabel.Text = "Build:"
        '
        'LatestBuildLabel
        '
        Me.LatestBuildLabel.AutoSize = True
        Me.LatestBuildLabel.Location = New System.Drawing.Point(38, 65)
        Me.LatestBuildLabel.Name = "LatestBuildLabel"
        Me.LatestBuildLabel.Size = New System.Drawing.Size(110, 13)
        Me.LatestBuildLabel.TabIndex = 3
        Me.LatestBuildLabel.Text = "Latest Build available:"
        '
        'InstalledVer
        '
        Me.InstalledVer.AutoSize = True
        Me.InstalledVer.Location = New System.Drawing.Point(155, 20)
        Me.InstalledVer.Name = "InstalledVer"
        Me.InstalledVer.Size = New System.Drawing.Size(0, 13)
        Me.InstalledVer.TabIndex = 5
        '
        'InstalledBuild
        '
        Me.InstalledBuild.AutoSize = True
        Me.InstalledBuild.Location = New System.Drawing.Point(155, 40)
        Me.InstalledBuild.Name = "InstalledBuild"
        Me.InstalledBuild.Size = New System.Drawing.Size(0, 13)
        Me.InstalledBuild.TabIndex = 6
        '
        'LatestBuild
        '
        Me.LatestBuild.AutoSize = True
        Me.LatestBuild.Location = New System.Drawing.Point(155, 65)
        Me.LatestBuild.Name = "LatestBuild"
        Me.LatestBuild.Size = New System.Drawing.Size(0, 13)
        Me.LatestBuild.TabIndex = 8
        '
        'StatusBox
        '
        Me.StatusBox.Location = New System.Drawing.Point(12, 90)
        Me.StatusBox.MaxLength = 2048
        Me.StatusBox.Multiline = True
        Me.StatusBox.Name = "StatusBox"
        Me.StatusBox.ReadOnly = True
        Me.StatusBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.StatusBox.Size = New System.Drawing.Size(370, 120)
        Me.StatusBox.TabIndex = 9
        Me.StatusBox.TabStop = False
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.TrayContextMenu
        Me.NotifyIcon.Icon = My.Resources.Resources.ChromiumIcon
        Me.NotifyIcon.Visible = True
        '
        'TrayContextMenu
        '
        Me.TrayContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripOpen, Me.ToolStripSettings, Me.ToolStripExit})
        Me.TrayContextMenu.Name = "TrayContextMenu"
        Me.TrayContextMenu.Size = New System.Drawing.Size(149, 70)
        '
        'ToolStripOpen
        '
        Me.ToolStripOpen.Name = "ToolStripOpen"
        Me.ToolStripOpen.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripOpen.Text = "Open Updater"
        '
        'ToolStripSettings
        '
        Me.ToolStripSettings.Name = "ToolStripSettings"
        Me.ToolStripSettings.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripSettings.Text = "Settings"
        '
        'ToolStripExit
        '
        Me.ToolStripExit.Name = "ToolStripExit"
        Me.ToolStripExit.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripExit.Text = "Exit Updater"
        '
        'DownloadStatusLabel
        '
        Me.DownloadStatusLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DownloadStatusLabel.Location = New System.Drawing.Point(12, 226)
        Me.DownloadStatusLabel.Name = "DownloadStatusLabel"
        Me.DownloadStatusLabel.Size = New System.Drawing.Size(200, 37)
        Me.DownloadStatusLabel.TabIndex = 14
        '
        'CheckButton
        '
        Me.CheckButton.Enabled = False
        Me.CheckButton.Location = New System.Drawing.Point(261, 230)
        Me.CheckButton.Name = "CheckButton"
        Me.CheckButton.Size = New System.Drawing.Size(121, 23)
        Me.CheckButton.TabIndex = 15
        Me.CheckButton.Text = "Check for Update"
        Me.MainToolTip.SetToolTip(Me.CheckButton, "Check for Chromium updates now")
        Me.CheckButton.UseVisualStyleBackColor = True
        '
        'ChromiumLogo
        '
        Me.ChromiumLogo.Image = My.Resources.Resources.ChromiumLogo
        Me.ChromiumLogo.Location = New System.Drawing.Point(292, 0)
        Me.ChromiumLogo.Name = "ChromiumLogo"
        Me.ChromiumLogo.Size = New System.Drawing.Size(90, 90)
        Me.ChromiumLogo.TabIndex = 10
        Me.ChromiumLogo.TabStop = False
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 272)
        Me.Controls.Add(Me.StatusBox)
        Me.Controls.Add(Me.InstalledVerLabel)
        Me.Controls.Add(Me.ChromiumLogo)
        Me.Controls.Add(Me.InstalledVer)
        Me.Controls.Add(Me.LatestBuildLabel)
        Me.Controls.Add(Me.InstalledBuildLabel)
        Me.Controls.Add(Me.LatestBuild)
        Me.Controls.Add(Me.InstalledBuild)
        Me.Controls.Add(Me.DownloadStatusLabel)
        Me.Controls.Add(Me.CheckButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = My.Resources.Resources.ChromiumIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.ShowInTaskbar = False
        Me.Text = "Chromium Updater"
        Me.TrayContextMenu.ResumeLayout(False)
        CType(Me.ChromiumLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InstalledVerLabel As System.Windows.Forms.Label
    Friend WithEvents InstalledBuildLabel As System.Windows.Forms.Label
    Friend WithEvents LatestBuildLabel As System.Windows.Forms.Label
    Friend WithEvents InstalledVer As System.Windows.Forms.Label
    Friend WithEvents InstalledBuild As System.Windows.Forms.Label
    Friend WithEvents LatestBuild As System.Windows.Forms.Label
    Friend WithEvents StatusBox As System.Windows.Forms.TextBox
    Friend WithEvents ChromiumLogo As System.Windows.Forms.PictureBox
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadStatusLabel As System.Windows.Forms.Label
    Friend WithEvents CheckButton As System.Windows.Forms.Button
    Friend WithEvents ToolStripSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainToolTip As System.Windows.Forms.ToolTip

End Class
