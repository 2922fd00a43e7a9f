''' <summary>
''' Settings dialog that loads stored preferences from Init into its controls and records each
''' loaded control value in a matching Prev field. On OK, each control is compared with its Prev
''' value, and only the settings that differ are written back through Init's setters. The Source and
''' Interval changes are skipped while Network reports a download in progress. Changing either of
''' them also resets the next check. Main's Settings menu item is disabled in the constructor and
''' re-enabled when the form closes. OK, Cancel and a normal form close all end in the FormClosing
''' handler, which disposes the form.
''' </summary>
Public Class Settings

#Region "Variables"
    ''' <summary>
    ''' These hold the control states as loaded, not the raw stored values, so that OK compares like
    ''' with like. PrevSource and PrevUpdateInterval hold list indexes.
    ''' </summary>
    Dim PrevSource As Byte
    Dim PrevUpdateInterval As Byte
    Dim PrevStartWithWin As Boolean
    Dim PrevCheckOnProgramStart As Boolean
    Dim PrevQuitAfterUpdate As Boolean
    Dim PrevUseChromeFlash As Boolean
    Dim PrevUseChromePdf As Boolean
#End Region

#Region "Form Loading"
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Disable Main's "Settings" ToolStripMenuItem.
        Main.ToolStripOpen.Enabled = False

        'Init all Settings.
        UpdateSourceSetting()
        UpdateIntervalSetting()
        UpdateStartWithWinSetting()
        UpdateCheckOnProgramStartSetting()
        UpdateQuitAfterUpdate()
        UpdateChromeFlashInstalled()
        UpdateChromePdfInstalled()

        'As long as Network.vb downloads an update, don't let the user change the Settings.
        If Network.GetDownloadInProgress = True Then
            ChooseSource.Enabled = False
            ChooseInterval.Enabled = False
        End If
    End Sub

    Private Sub UpdateSourceSetting()
        Dim Source As Byte = Init.GetSource
        ' Any stored value other than 1 shows as index 0, so an unexpected value is displayed as
        ' Continuous.
        If Source = 1 Then
            ChooseSource.SelectedIndex = 1 'Snapshot
        Else
            ChooseSource.SelectedIndex = 0 'Continuous
        End If
        PrevSource = Convert.ToByte(ChooseSource.SelectedIndex)
    End Sub

    Private Sub UpdateIntervalSetting()
        Dim Interval As Integer = Init.GetUpdateInterval

        ' Maps seconds to list positions in the order 3600, 21600, 43200, 86400, 604800 and
        ' 2592000. Index 3 is the fallback, so both 86400 and an unlisted value such as 7200 show
        ' as index 3.
        Select Case Interval
            Case 3600
                ChooseInterval.SelectedIndex = 0
            Case 21600
                ChooseInterval.SelectedIndex = 1
            Case 43200
                ChooseInterval.SelectedIndex = 2
            Case 604800
                ChooseInterval.SelectedIndex = 4
            Case 2592000
                ChooseInterval.SelectedIndex = 5
            Case Else
                ChooseInterval.SelectedIndex = 3
        End Select
        ' An unlisted stored value shown as index 3 counts as unchanged, so it stays stored unless
        ' the user picks another entry.
        PrevUpdateInterval = Convert.ToByte(ChooseInterval.SelectedIndex)
    End Sub

    Private Sub UpdateStartWithWinSetting()
        StartWithWinBox.Checked = Init.GetStartWithWin
        PrevStartWithWin = StartWithWinBox.Checked
    End Sub

    Private Sub UpdateCheckOnProgramStartSetting()
        CheckOnProgramStartBox.Checked = Init.GetCheckOnProgramStart
        PrevCheckOnProgramStart = CheckOnProgramStartBox.Checked
    End Sub

    Private Sub UpdateQuitAfterUpdate()
        QuitAfterUpdateBox.Checked = Init.GetQuitAfterUpdate
        PrevQuitAfterUpdate = QuitAfterUpdateBox.Checked
    End Sub

    Private Sub UpdateChromeFlashInstalled()
        ' When the getter yields Nothing, the box is disabled and its Checked state is left as the
        ' designer set it. The user cannot toggle a disabled box, so OK never writes this setting.
        If Init.GetChromeFlash <> Nothing Then
            UseChromeFlashBox.Enabled = True
            UseChromeFlashBox.Checked = Init.GetUseChromeFlash
        Else
            UseChromeFlashBox.Enabled = False
        End If
        PrevUseChromeFlash = UseChromeFlashBox.Checked
    End Sub

    Private Sub UpdateChromePdfInstalled()
        ' Follows the same rule as the Flash box above.
        If Init.GetChromePdf <> Nothing Then
            UseChromePdfBox.Enabled = True
            UseChromePdfBox.Checked = Init.GetUseChromePdf
        Else
            UseChromePdfBox.Enabled = False
        End If
        PrevUseChromePdf = UseChromePdfBox.Checked
    End Sub
#End Region

#Region "Changes to the Settings"
    Private Sub ChromeLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ChromeLink.LinkClicked
        'Open the Google Chrome download page in the user's Internet Browser.
        Process.Start("http://chrome.google.com")
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Save changes only if they actually were made.
        Dim ChangeSettings As Boolean = (PrevSource <> ChooseSource.SelectedIndex) _
                                           Or (PrevUpdateInterval <> ChooseInterval.SelectedIndex) _
                                           Or (PrevStartWithWin <> StartWithWinBox.Checked) _
                                           Or (PrevCheckOnProgramStart <> CheckOnProgramStartBox.Checked) _
                                           Or (PrevQuitAfterUpdate <> QuitAfterUpdateBox.Checked) _
                                           Or (PrevUseChromeFlash <> UseChromeFlashBox.Checked) _
                                           Or (PrevUseChromePdf <> UseChromePdfBox.Checked)

        If ChangeSettings = True Then
            '0 = Continuous; 1 = Snapshot
            If Network.GetDownloadInProgress = False And PrevSource <> ChooseSource.SelectedIndex Then
                Init.SetSource(Convert.ToByte(ChooseSource.SelectedIndex))
                'Reset "Update to Install" and "Downloaded Build" if needed.
                If Init.GetUpdateToInstall = True Then
                    Init.SetUpdateToInstall(False)
                    Init.SetDownloadedBuild(Init.GetInstalledBuild)
                End If
            End If

            If Network.GetDownloadInProgress = False And PrevUpdateInterval <> ChooseInterval.SelectedIndex Then
                ' This is the inverse of the mapping in UpdateIntervalSetting. For example, index
                ' 3 and any unexpected index both store 86400.
                Select Case ChooseInterval.SelectedIndex
                    Case 0
                        Init.SetUpdateInterval(3600)
                    Case 1
                        Init.SetUpdateInterval(21600)
                    Case 2
                        Init.SetUpdateInterval(43200)
                    Case 4
                        Init.SetUpdateInterval(604800)
                    Case 5
                        Init.SetUpdateInterval(2592000)
                    Case Else
                        Init.SetUpdateInterval(86400)
                End Select
            End If

            If PrevStartWithWin <> StartWithWinBox.Checked Then
                Init.SetStartWithWin(StartWithWinBox.Checked)
            End If

            If PrevCheckOnProgramStart <> CheckOnProgramStartBox.Checked Then
                Init.SetCheckOnProgramStart(CheckOnProgramStartBox.Checked)
            End If

            If PrevQuitAfterUpdate <> QuitAfterUpdateBox.Checked Then
                Init.SetQuitAfterUpdate(QuitAfterUpdateBox.Checked)
            End If

            ' The flag is stored first, then Main copies or deletes the Flash files to match it.
            If PrevUseChromeFlash <> UseChromeFlashBox.Checked Then
                Init.SetUseChromeFlash(UseChromeFlashBox.Checked)
                Select Case UseChromeFlashBox.Checked
                    Case True
                        'Copy Flash to Chromium.
                        Main.CopyFlashToChromium()
                    Case False
                        'Delete Flash.
                        Main.DeleteFlashFromChromium()
                End Select
            End If
            ' Same pattern as Flash, for the PDF files.
            If PrevUseChromePdf <> UseChromePdfBox.Checked Then
                Init.SetUseChromePdf(UseChromePdfBox.Checked)
                Select Case UseChromePdfBox.Checked
                    Case True
                        'Copy PDF to Chromium.
                        Main.CopyPdfToChromium()
                    Case False
                        'Delete PDF.
                        Main.DeletePdfFromChromium()
                End Select
            End If

            'If the Update Interval or the Chromium Source was changed then reset Init.vb's "Next Check".
            If PrevUpdateInterval <> ChooseInterval.SelectedIndex Or PrevSource <> ChooseSource.SelectedIndex Then
                Init.ResetNextCheck(0)
            End If

        End If

        ' The form closes whether or not anything was saved.
        CloseForm()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        CloseForm()
    End Sub

    Private Sub CloseForm()
        'Close the Settings form by raising the Settings_Close event with "user closing" as CloseReason.
        Dim FormClose As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Settings_Close(Me, FormClose)
    End Sub

    ''' <summary>
    ''' Because this handles FormClosing, closing through the title bar also re-enables Main's menu
    ''' item and disposes the form, just as OK and Cancel do.
    ''' </summary>
    Private Sub Settings_Close(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Enable Main's "Settings" ToolStripMenuItem.
        Main.ToolStripOpen.Enabled = True
        Me.Dispose()
    End Sub
#End Region

End Class
