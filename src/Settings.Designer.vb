<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.UpdateIntervalLabel = New System.Windows.Forms.Label
        Me.SettingsHeaderLabel = New System.Windows.Forms.Label
        Me.SettingsTextLabel = New System.Windows.Forms.Label
        Me.SourceLabel = New System.Windows.Forms.Label
        Me.ChromeLink = New System.Windows.Forms.LinkLabel
        Me.ChooseInterval = New System.Windows.Forms.ComboBox
        Me.ChooseSource = New System.Windows.Forms.ComboBox
        Me.CopyrightLabel = New System.Windows.Forms.Label
        Me.CheckOnProgramStartBox = New System.Windows.Forms.CheckBox
        Me.DialogButtons = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.UseChromeFlashBox = New System.Windows.Forms.CheckBox
        Me.SettingsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UseChromePdfBox = New System.Windows.Forms.CheckBox
        Me.StartWithWinBox = New System.Windows.Forms.CheckBox
        Me.QuitAfterUpdateBox = New System.Windows.Forms.CheckBox
        Me.ChromiumLogo = New System.Windows.Forms.PictureBox
        Me.DialogButtons.SuspendLayout()
        CType(Me.ChromiumLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpdateIntervalLabel
        '
        Me.UpdateIntervalLabel.AutoSize = True
        Me.UpdateIntervalLabel.Location = New System.Drawing.Point(12, 132)
        Me.UpdateIntervalLabel.Name = "UpdateIntervalLabel"
        Me.UpdateIntervalLabel.Size = New System.Drawing.Size(83, 13)
        Me.UpdateIntervalLabel.TabIndex = 13
        Me.UpdateIntervalLabel.Text = "Update Interval:"
        '
        'SettingsHeaderLabel
        '
        Me.SettingsHeaderLabel.AutoSize = True
        Me.SettingsHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SettingsHeaderLabel.Location = New System.Drawing.Point(12, 12)
        Me.SettingsHeaderLabel.Name = "SettingsHeaderLabel"
        Me.SettingsHeaderLabel.Size = New System.Drawing.Size(181, 13)
        Me.SettingsHeaderLabel.TabIndex = 16
        Me.SettingsHeaderLabel.Text = "Welcome to Chromium Updater"
        '
        'SettingsTextLabel
        '
        Me.SettingsTextLabel.Location = New System.Drawing.Point(12, 37)
        Me.SettingsTextLabel.Name = "SettingsTextLabel"
        Me.SettingsTextLabel.Size = New System.Drawing.Size(274, 40)
        Me.SettingsTextLabel.TabIndex = 18
        Me.SettingsTextLabel.Text = "Please note that Chromium Updater only supports Continuous and Snapshot Trunks. F" & _
            "or the latest stable Release, please visit"
        '
        'SourceLabel
        '
        Me.SourceLabel.AutoSize = True
        Me.SourceLabel.Location = New System.Drawing.Point(12, 105)
        Me.SourceLabel.Name = "SourceLabel"
        Me.SourceLabel.Size = New System.Drawing.Size(86, 13)
        Me.SourceLabel.TabIndex = 19
        Me.SourceLabel.Text = "Channel Source:"
        '
        'ChromeLink
        '
        Me.ChromeLink.AutoSize = True
        Me.ChromeLink.Location = New System.Drawing.Point(113, 63)
        Me.ChromeLink.Name = "ChromeLink"
        Me.ChromeLink.Size = New System.Drawing.Size(131, 13)
        Me.ChromeLink.TabIndex = 0
        Me.ChromeLink.TabStop = True
        Me.ChromeLink.Text = "http://chrome.google.com"
        Me.SettingsToolTip.SetToolTip(Me.ChromeLink, "Download Google Chrome")
        '
        'ChooseInterval
        '
        Me.ChooseInterval.FormattingEnabled = True
        Me.ChooseInterval.Items.AddRange(New Object() {"Every hour", "Every 6 hours", "Every 12 hours", "Every day", "Every week", "Every month"})
        Me.ChooseInterval.Location = New System.Drawing.Point(165, 129)
        Me.ChooseInterval.Name = "ChooseInterval"
        Me.ChooseInterval.Size = New System.Drawing.Size(121, 21)
        Me.ChooseInterval.TabIndex = 2
        Me.SettingsToolTip.SetToolTip(Me.ChooseInterval, "Select Interval for Chromium Updates")
        '
        'ChooseSource
        '
        Me.ChooseSource.FormattingEnabled = True
        Me.ChooseSource.Items.AddRange(New Object() {"Continuous", "Snapshot"})
        Me.ChooseSource.Location = New System.Drawing.Point(165, 102)
        Me.ChooseSource.Name = "ChooseSource"
        Me.ChooseSource.Size = New System.Drawing.Size(121, 21)
        Me.ChooseSource.TabIndex = 1
        Me.SettingsToolTip.SetToolTip(Me.ChooseSource, "Select Chromium Updater's Download Source")
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.CopyrightLabel.Location = New System.Drawing.Point(12, 237)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.Size = New System.Drawing.Size(180, 30)
        Me.CopyrightLabel.TabIndex = 24
        Me.CopyrightLabel.Text = "Chromium Updater 1.3.710 Copyright ©  RaldaNia 2010"
        '
        'CheckOnProgramStartBox
        '
        Me.CheckOnProgramStartBox.AutoSize = True
        Me.CheckOnProgramStartBox.Location = New System.Drawing.Point(165, 180)
        Me.CheckOnProgramStartBox.Name = "CheckOnProgramStartBox"
        Me.CheckOnProgramStartBox.Size = New System.Drawing.Size(139, 17)
        Me.CheckOnProgramStartBox.TabIndex = 6
        Me.CheckOnProgramStartBox.Text = "Check on Program Start"
        Me.SettingsToolTip.SetToolTip(Me.CheckOnProgramStartBox, "Always check for updates on Program Start")
        Me.CheckOnProgramStartBox.UseVisualStyleBackColor = True
        '
        'DialogButtons
        '
        Me.DialogButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DialogButtons.ColumnCount = 2
        Me.DialogButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DialogButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DialogButtons.Controls.Add(Me.OK_Button, 0, 0)
        Me.DialogButtons.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.DialogButtons.Location = New System.Drawing.Point(236, 237)
        Me.DialogButtons.Name = "DialogButtons"
        Me.DialogButtons.RowCount = 1
        Me.DialogButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DialogButtons.Size = New System.Drawing.Size(146, 29)
        Me.DialogButtons.TabIndex = 27
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        Me.SettingsToolTip.SetToolTip(Me.OK_Button, "Save your settings")
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Abbrechen"
        Me.SettingsToolTip.SetToolTip(Me.Cancel_Button, "Close without saving")
        '
        'UseChromeFlashBox
        '
        Me.UseChromeFlashBox.AutoSize = True
        Me.UseChromeFlashBox.Location = New System.Drawing.Point(15, 157)
        Me.UseChromeFlashBox.Name = "UseChromeFlashBox"
        Me.UseChromeFlashBox.Size = New System.Drawing.Size(144, 17)
        Me.UseChromeFlashBox.TabIndex = 3
        Me.UseChromeFlashBox.Text = "Use Chrome Flash Plugin"
        Me.SettingsToolTip.SetToolTip(Me.UseChromeFlashBox, "Use Google Chrome's Flash Plugin (only available when Google Chrome is installed)")
        Me.UseChromeFlashBox.UseVisualStyleBackColor = True
        '
        'UseChromePdfBox
        '
        Me.UseChromePdfBox.AutoSize = True
        Me.UseChromePdfBox.Location = New System.Drawing.Point(15, 180)
        Me.UseChromePdfBox.Name = "UseChromePdfBox"
        Me.UseChromePdfBox.Size = New System.Drawing.Size(140, 17)
        Me.UseChromePdfBox.TabIndex = 4
        Me.UseChromePdfBox.Text = "Use Chrome PDF Plugin"
        Me.SettingsToolTip.SetToolTip(Me.UseChromePdfBox, "Use Google Chrome's PDF Plugin (only available when Google Chrome is installed)")
        Me.UseChromePdfBox.UseVisualStyleBackColor = True
        '
        'StartWithWinBox
        '
        Me.StartWithWinBox.AutoSize = True
        Me.StartWithWinBox.Location = New System.Drawing.Point(165, 157)
        Me.StartWithWinBox.Name = "StartWithWinBox"
        Me.StartWithWinBox.Size = New System.Drawing.Size(117, 17)
        Me.StartWithWinBox.TabIndex = 5
        Me.StartWithWinBox.Text = "Start with Windows"
        Me.SettingsToolTip.SetToolTip(Me.StartWithWinBox, "Launch Chromium Updater when Windows starts")
        Me.StartWithWinBox.UseVisualStyleBackColor = True
        '
        'QuitAfterUpdateBox
        '
        Me.QuitAfterUpdateBox.AutoSize = True
        Me.QuitAfterUpdateBox.Location = New System.Drawing.Point(165, 204)
        Me.QuitAfterUpdateBox.Name = "QuitAfterUpdateBox"
        Me.QuitAfterUpdateBox.Size = New System.Drawing.Size(160, 17)
        Me.QuitAfterUpdateBox.TabIndex = 7
        Me.QuitAfterUpdateBox.Text = "Quit after successful Update"
        Me.SettingsToolTip.SetToolTip(Me.QuitAfterUpdateBox, "Close Chromium Updater after Chromium has been updated")
        Me.QuitAfterUpdateBox.UseVisualStyleBackColor = True
        '
        'ChromiumLogo
        '
        Me.ChromiumLogo.Image = Global.Chromium_Updater.My.Resources.Resources.ChromiumLogo
        Me.ChromiumLogo.Location = New System.Drawing.Point(292, 0)
        Me.ChromiumLogo.Name = "ChromiumLogo"
        Me.ChromiumLogo.Size = New System.Drawing.Size(90, 90)
        Me.ChromiumLogo.TabIndex = 15
        Me.ChromiumLogo.TabStop = False
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 272)
        Me.Controls.Add(Me.QuitAfterUpdateBox)
        Me.Controls.Add(Me.StartWithWinBox)
        Me.Controls.Add(Me.UseChromePdfBox)
        Me.Controls.Add(Me.UseChromeFlashBox)
        Me.Controls.Add(Me.DialogButtons)
        Me.Controls.Add(Me.CheckOnProgramStartBox)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Controls.Add(Me.ChooseSource)
        Me.Controls.Add(Me.ChooseInterval)
        Me.Controls.Add(Me.ChromeLink)
        Me.Controls.Add(Me.SourceLabel)
        Me.Controls.Add(Me.SettingsTextLabel)
        Me.Controls.Add(Me.SettingsHeaderLabel)
        Me.Controls.Add(Me.ChromiumLogo)
        Me.Controls.Add(Me.UpdateIntervalLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Settings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chromium Updater Settings"
        Me.DialogButtons.ResumeLayout(False)
        CType(Me.ChromiumLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UpdateIntervalLabel As System.Windows.Forms.Label
    Friend WithEvents ChromiumLogo As System.Windows.Forms.PictureBox
    Friend WithEvents SettingsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsTextLabel As System.Windows.Forms.Label
    Friend WithEvents SourceLabel As System.Windows.Forms.Label
    Friend WithEvents ChromeLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ChooseInterval As System.Windows.Forms.ComboBox
    Friend WithEvents ChooseSource As System.Windows.Forms.ComboBox
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents CheckOnProgramStartBox As System.Windows.Forms.CheckBox
    Friend WithEvents DialogButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents UseChromeFlashBox As System.Windows.Forms.CheckBox
    Friend WithEvents SettingsToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents UseChromePdfBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartWithWinBox As System.Windows.Forms.CheckBox
    Friend WithEvents QuitAfterUpdateBox As System.Windows.Forms.CheckBox

End Class
