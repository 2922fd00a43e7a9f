Public Class Main
    Private NotifyAlreadyShown As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If GetParameterSet("autorun") = True Then CloseForm()

        ' Do the stuff in the background before showing the form
        ' (so that the form can update its contents as it appears)
        Dim BackgroundThread As System.Threading.Thread
        BackgroundThread = New System.Threading.Thread(AddressOf MainBackgroundThread)
        BackgroundThread.IsBackground = True
        BackgroundThread.Start()

    End Sub

    Private Sub MainBackgroundThread()
        Dim InstalledBuildNum As Integer

        InstalledBuildNum = GetInstalledBuild()

        ' Gather information that might be displayed in the GUI
        UpdateInstalledVerText(GetInstalledVer)
        UpdateInstalledBuildText(InstalledBuildNum.ToString)

        ' Set the latest build to zero on application start (it may have been changed)
        UpdateLatestBuildText("0")

        ' Check to see if there is an update to install. 
        ' This would happen if the application is restarted or is installed WHILE THE NOTIFY ICON IS IN USE
        ' (such cases can leave an update downloaded).
        SetUpdateToInstall(GetDownloadedBuild() > InstalledBuildNum)

        ' Reset next check time so that the updater checks on program start
        If GetCheckOnProgramStart() = True Then ResetNextCheck(0)

        ' Begin background sub
        Do
            UpdateToInstallCheck()

            ' Stop update check if an update is pending install (to avoid a dual-download)
            If GetUpdateToInstall() = False Then UpdateStatusText(StatusID:=0)

            ' Check the network state
            CheckNetworkState()

            ' Check for updates
            UpdateCheckButton(State:=GetNetworkAvailable)
            If GetNetworkAvailable() = True Then UpdateCheck()

            ' Check for update install approx every 5 seconds and notify approx every .5 seconds
            Sleep(If(WindowState = FormWindowState.Minimized, 5000, 500))
        Loop
    End Sub

    Private Sub UpdateToInstallCheck()
        If GetUpdateToInstall() = False Then Exit Sub

        If ChromiumRunning() = False Then
            InstallUpdate()
        Else
            UpdateStatusText(StatusID:=2)
            ' Notify the user that there is an update to install
            If NotifyAlreadyShown = False Then ShowNotifyBalloonTip(TipID:=0)
        End If
    End Sub

    Private Sub UpdateCheck()
        Dim Now As Date
        Now = Date.Now()
        If GetNextCheck() <= Now Then
            Dim DownloadedBuildNum, LatestBuildNum As Integer
            Dim DownloadThread As System.Threading.Thread


            DownloadedBuildNum = GetDownloadedBuild()
            LatestBuildNum = GetLatestBuild()

            ' Publish latest build number in the GUI
            UpdateLatestBuildText(LatestBuildNum.ToString)

            ' Publish changelog and additional info in the GUI
            UpdateDetailBox(GetStatusText(LatestBuildNum))

            ' There is a new file to download, so let's do it (only 1 download at a time, while there is no update to install)
            If GetInstalledBuild() < LatestBuildNum And DownloadedBuildNum < LatestBuildNum Then
                DownloadThread = New System.Threading.Thread(AddressOf DownloadUpdate)
                DownloadThread.IsBackground = True
                DownloadThread.Start()
                While DownloadThread.IsAlive
                    ' Update the GUI while the update is being downloaded
                    UpdateStatusText(StatusID:=1)
                    Sleep(500)
                End While
            End If

            If GetNetworkAvailable() = True Then
                ' Only record the check as done while there is network access
                SetLastChecked(Now)
                SetNextCheck()
            End If

        End If
    End Sub

    Private Sub DownloadUpdate()
        Dim LatestBuildNum As Integer
        LatestBuildNum = GetLatestBuild()

        ' Disable the 'Check for update' button while the download is in progress
        UpdateCheckButton(State:=False)
        SetDownloadInProgress(True)
        Dim DownloadStats(1) As Integer
        ' Continue to download the update whilst there is network access (if network access is lost, local download vars will be reinitialised by the setter)
        ' (http module uses a generic read function and will restart downloads, progress will be updated automatically)
        While GetDownloadInProgress()
            DownloadStats = DownloadItem(GetDownloadURL(LatestBuildNum), _
                                         "mini_installer.exe", GetTempPath, True, DownloadStats(0), DownloadStats(1))
        End While

        ' Return execution to the main thread
        If GetNetworkAvailable() = False Then Exit Sub

        ' Publish INSTALLED and downloaded chromium version numbers and set the state of the GUI elements
        SetDownloadedBuild(LatestBuildNum)
        SetUpdateToInstall(True)

        ' Reset the notificiation balloon tip
        NotifyAlreadyShown = False

        ' Enable the 'Check for update' button
        UpdateCheckButton(State:=True)
    End Sub

    Private Shared Function ChromiumRunning() As Boolean
        Dim ProcessArray() As Process
        ProcessArray = Process.GetProcesses

        Dim ProcessObj As Process
        ' Check to see if Chromium is open before updating
        For Each ProcessObj In ProcessArray
            If String.Compare(ProcessObj.ProcessName, "chrome", False) = 0 Then
                ' Don't update as Chromium is running!
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub InstallUpdate()
        Dim ChromiumInstaller As String
        Dim SetupProcess As Process

        ' Build location for Chromium's setup file
        ChromiumInstaller = GetTempPath() & "\mini_installer.exe"

        ' Update the GUI to reflect the change in updater state
        UpdateStatusText(StatusID:=3)

        ' Run the setup program from the temp folder
        Try
            SetupProcess = New Process
            With SetupProcess.StartInfo
                .FileName = ChromiumInstaller
                .WindowStyle = ProcessWindowStyle.Hidden
            End With
            SetupProcess.Start()
            SetupProcess.WaitForExit()
            SetupProcess.Close()

            ' Delete old Chromium versions (the previous versions are still functional for a short period during the update)
            DeleteOldAppFolders()

            ' Replace the shockwave DLL (after any updates potentially delete it, but only if required by the user)
            If GetUseChromeFlash() Then
                CopyFlashToChromium()
            Else
                DeleteFlashFromChromium()
            End If

            ' Replace the pdf DLL (after any updates potentially delete it, but only if required by the user)
            If GetUseChromePdf() Then
                CopyPdfToChromium()
            Else
                DeletePdfFromChromium()
            End If

            ' Update which version is installed
            SetInstalledBuild(GetDownloadedBuild())

            ' Close the updater after successfully updating if the user has chosen
            If GetQuitAfterUpdate() = True Then ShutdownChromiumUpdater(True)

            ' Reload the updater UI elements
            UpdateInstalledVerText(GetInstalledVer)
            UpdateInstalledBuildText(GetInstalledBuild.ToString)
            ' Indicate that no update is pending install
            SetUpdateToInstall(False)
            ' If the user updates manually or Chromium closes automatically without them knowing, a balloon tip will be shown
            ShowNotifyBalloonTip(TipID:=1)
        Catch
            ' Current installation process failed
            ' Force reload of program state
            SetUpdateToInstall(False)
            SetDownloadedBuild(0)
            ResetNextCheck(0)
        End Try
    End Sub

    Private Delegate Sub SetBooleanCallback(ByVal Value As Boolean)

    Private Sub ShutdownChromiumUpdater(ByVal State As Boolean)
        ' ShutdownChromiumUpdater must always be thread-safe, so code must be tested here, and re-run in the main program thread
        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, and returns true if they do not match
            If Me.InvokeRequired Then
                Dim d As New SetBooleanCallback(AddressOf ShutdownChromiumUpdater)
                Me.Invoke(d, New Object() {State})
                ' Shut down the form (this will also terminate the application if the form is the mainwindow)
            ElseIf State = True Then
                Me.Dispose()
            End If
        Catch
        End Try
    End Sub

    Private Shared Sub DeleteOldAppFolders()
        Dim ChromiumFolders() As String
        Dim InstalledVersion, FolderVersion As Version

        Try
            ChromiumFolders = GetChromiumBinFolders()

            ' Extract the new version
            InstalledVersion = New Version(GetInstalledVer)

            ' Delete nothing if the program doesn't know what folders are installed
            If ChromiumFolders.Length <= 1 Then Exit Sub

            For Each BinFolder In ChromiumFolders
                FolderVersion = New Version(IO.Path.GetFileName(BinFolder))
                ' Lower bin folder values indicate older versions
                ' When booting into a new version of Chromium, the last version's DLLs should exist as well.
                If FolderVersion < InstalledVersion Then
                    DeleteAllSubFolders(FolderToDelete:=BinFolder)
                End If
            Next
        Catch
        End Try
    End Sub

    Private Shared Sub DeleteAllSubFolders(ByVal FolderToDelete As String)
        ' Delete files and subfolders
        Dim ChromiumDir As New System.IO.DirectoryInfo(FolderToDelete)
        Dim ChildFolders() As System.IO.DirectoryInfo = ChromiumDir.GetDirectories
        Dim Files() As System.IO.FileInfo = ChromiumDir.GetFiles()

        ' Delete all subfolders recursively
        For Each ChildFolder As System.IO.DirectoryInfo In ChildFolders
            DeleteAllSubFolders(ChildFolder.FullName)
        Next

        ' Delete all files in the current folder (returning to the State of the previous call)
        For Each ChromiumFile As System.IO.FileInfo In Files
            ChromiumFile.Delete()
        Next

        ' Delete folder
        ChromiumDir.Delete()
    End Sub

    Friend Shared Sub CopyFlashToChromium()
        Try
            Dim GcswfPath, GcswfDest As String
            GcswfPath = GetChromeFlash()
            GcswfDest = GetChromiumBinFolders()(0) & "\gcswf32.dll"
            If IO.File.Exists(GcswfPath) = True Then IO.File.Copy(GcswfPath, GcswfDest, True)
        Catch
        End Try
    End Sub

    Friend Shared Sub DeleteFlashFromChromium()
        Try
            Dim BinFolders() As String
            BinFolders = GetChromiumBinFolders()
            Dim GcswfFullPath As String
            GcswfFullPath = BinFolders(0) & "\gcswf32.dll"
            If IO.File.Exists(GcswfFullPath) = True Then _
                IO.File.Delete(GcswfFullPath)
        Catch
        End Try
    End Sub

    Friend Shared Sub CopyPdfToChromium()
        Try
            Dim PdfPath, PdfDest As String
            PdfPath = GetChromePdf()
            PdfDest = GetChromiumBinFolders()(0) & "\pdf.dll"
            If IO.File.Exists(PdfPath) = True Then IO.File.Copy(PdfPath, PdfDest, True)
        Catch
        End Try
    End Sub

    Friend Shared Sub DeletePdfFromChromium()
        Try
            Dim BinFolders() As String
            BinFolders = GetChromiumBinFolders()
            Dim PdfFullPath As String
            PdfFullPath = BinFolders(0) & "\pdf.dll"
            If IO.File.Exists(PdfFullPath) = True Then _
                IO.File.Delete(PdfFullPath)
        Catch
        End Try
    End Sub

    Private Sub ShowNotifyBalloonTip(ByVal TipID As Byte)
        ' Balloon tips should only be shown when running in interactive mode
        If GetParameterSet("silent") Then Exit Sub

        Dim Msg As String

        ' Set the notify bubble message depending on what message was requested
        Select Case TipID
            Case 0
                Msg = "A new version of Chromium has been downloaded. " & _
                        "It will be updated the next time you close Chromium."
                ' Set the notification variable so that it won't be shown again (i.e. notify again
                ' only after an successful check and download).
                NotifyAlreadyShown = True
            Case 1
                Msg = "A new version of Chromium has been installed."

            Case Else
                Exit Sub
        End Select

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, and returns true if they do not match
            ' (the balloon closes itself only on the thread that shows it)
            If Me.InvokeRequired Then
                Dim d As New SetByteCallback(AddressOf ShowNotifyBalloonTip)
                Me.Invoke(d, New Object() {TipID})
            Else
                NotifyIcon.BalloonTipTitle = "Chromium Updater"
                NotifyIcon.BalloonTipText = Msg
                NotifyIcon.ShowBalloonTip(5000)
            End If
        Catch
        End Try
    End Sub

    Private Delegate Sub SetTextCallback(ByVal Text As String)

    Private Sub UpdateInstalledVerText(ByVal InstalledVerText As String)
        If String.Compare(InstalledVerText, "0", False) = 0 Then
            InstalledVerText = "not available"
        End If

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread,
            ' and returns true if they do not match
            If Me.InstalledVer.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf UpdateInstalledVerText)
                Me.Invoke(d, New Object() {InstalledVerText})
            Else
                Me.InstalledVer.Text = InstalledVerText
            End If
        Catch
        End Try
    End Sub

    Private Sub UpdateInstalledBuildText(ByVal InstalledBuildText As String)
        If String.Compare(InstalledBuildText, "0", False) = 0 Then
            InstalledBuildText = "not available"
        End If

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, 
            ' and returns true if they do not match
            If Me.InstalledBuild.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf UpdateInstalledBuildText)
                Me.Invoke(d, New Object() {InstalledBuildText})
            Else
                Me.InstalledBuild.Text = InstalledBuildText
            End If
        Catch
        End Try
    End Sub

    Private Sub UpdateLatestBuildText(ByVal LatestBuildText As String)
        If String.Compare(LatestBuildText, "0", False) = 0 Then
            LatestBuildText = "not checked"
        End If

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, 
            ' and returns true if they do not match
            If Me.LatestBuild.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf UpdateLatestBuildText)
                Me.Invoke(d, New Object() {LatestBuildText})
            Else
                Me.LatestBuild.Text = LatestBuildText
            End If
        Catch
        End Try
    End Sub

    Private Sub UpdateDetailBox(ByVal StatusBoxText As String)
        Const StatusBoxMaxLineCount As Integer = 2048

        If StatusBoxText.Length > StatusBoxMaxLineCount Then _
            StatusBoxText = StatusBoxText.Substring(0, StatusBoxMaxLineCount)

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, 
            ' and returns true if they do not match.
            If Me.StatusBox.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf UpdateDetailBox)
                Me.Invoke(d, New Object() {StatusBoxText})
            Else
                Me.StatusBox.Text = StatusBoxText
            End If
        Catch
        End Try
    End Sub

    Private Delegate Sub SetByteCallback(ByVal Value As Byte)

    Private Sub UpdateStatusText(ByVal StatusID As Byte)
        Dim StatusText As String
        Select Case StatusID
            Case 0
                StatusText = "Last Check: " & GetLastChecked.ToString

            Case 1
                StatusText = String.Format("Downloading Update: {0}% done...", GetDownloadStatus())

            Case 2
                StatusText = String.Format("There is an update available!{0}Close Chromium to install.", vbCr)

            Case 3
                StatusText = "Installing Update..."

            Case Else
                Exit Sub
        End Select

        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, and returns true if they do not match
            If Me.DownloadStatusLabel.InvokeRequired Then
                Dim d As New SetByteCallback(AddressOf UpdateStatusText)
                Me.Invoke(d, New Object() {StatusID})
                NotifyIcon.Text = StatusText
            Else
                Me.DownloadStatusLabel.Text = StatusText
                NotifyIcon.Text = StatusText
            End If
        Catch
        End Try
    End Sub

    Private Sub UpdateCheckButton(ByVal State As Boolean)
        ' UpdateCheckButton must always be thread-safe, so code must be tested here, and re-run in the main program thread
        Try
            ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the parent thread, and returns true if they do not match
            If Me.CheckButton.InvokeRequired Then
                Dim d As New SetBooleanCallback(AddressOf UpdateCheckButton)
                Me.Invoke(d, New Object() {State})
            Else
                Me.CheckButton.Enabled = State
            End If
        Catch
        End Try
    End Sub

    Private Sub CheckButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckButton.Click
        ' Manual update check called
        ResetNextCheck(0)
    End Sub

    Private Sub NotifyIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        ' Don't interfere with other open forms
        If Application.OpenForms.Count <> 1 Then Exit Sub

        If Me.WindowState = FormWindowState.Minimized Then
            OpenForm()
        Else
            CloseForm()
        End If
    End Sub

    Private Sub ToolStripOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripOpen.Click
        ' Don't interfere with other open forms
        If Application.OpenForms.Count <> 1 Then Exit Sub
        OpenForm()
    End Sub

    Private Sub ToolStripSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSettings.Click
        Dim SettingsForm As New Settings

        ' Close Updater and launch the settings form
        CloseForm()
        SettingsForm.Show()
    End Sub

    Private Sub OpenForm()
        Me.WindowState = FormWindowState.Normal
        Me.Show()
    End Sub

    Private Sub CloseForm()
        Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Main_Close(Me, e)
    End Sub

    Private Sub Main_Close(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' If the user closes Windows with the program running, allow the form to close (so it can save settings)
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.TaskManagerClosing Then
            Me.Dispose()
            Exit Sub
        End If

        ' Otherwise (e.g. user clicks the X), disable the termination of the application by reversing the results of the form closing
        e.Cancel = True
        Me.Hide()
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub ToolStripExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripExit.Click
        Me.Dispose()
    End Sub

    Private Sub Main_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Remove the tray icon with the form (Mono's NotifyIcon is not in the components container)
        NotifyIcon.Dispose()
    End Sub

    Private Sub Sleep(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class
