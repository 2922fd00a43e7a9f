''' <summary>
''' The program's jobs through its own classes: the rules they rest on, then the window as the
''' program starts it, its settings dialog, and the update check, download and install against a
''' build server served from a temporary folder on loopback.
''' </summary>
<TestCaseOrderer("ChromiumUpdater.Tests.WrittenOrder", "ChromiumUpdater.Tests")>
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts from a cleared registry and cleared folders, with BUILD_SERVER aimed at the
    ''' closed port, so nothing from an earlier test or a real install leaks in.
    ''' </summary>
    Public Sub New()
        Clean()
    End Sub

    ''' <summary>
    ''' Clearing again afterwards matters because the window started by Program carries on into the
    ''' next test and would otherwise find this test's values.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Clean()
    End Sub

    <Fact>
    Public Sub NextCheckFollowsTheUpdateInterval()
        ' A fixed moment makes each expected next check exact: it is this time plus the interval's
        ' hours.
        Dim LastChecked As New Date(2026, 3, 1, 8, 30, 0)
        Init.SetLastChecked(LastChecked)
        ' Interval in seconds, and the hours to the next check; any other interval gives one day.
        For Each Rule In {(3600, 1), (21600, 6), (43200, 12), (604800, 7 * 24), (2592000, 30 * 24), (86400, 24), (7200, 24)}
            Init.SetUpdateInterval(Rule.Item1)
            Init.SetNextCheck()
            ' For example, 21600 seconds gives LastChecked plus 6 hours, and 7200, which is not
            ' one of the listed intervals, falls back to 24 hours, as 86400 does.
            Assert.Equal(LastChecked.AddHours(Rule.Item2), Init.GetNextCheck())
        Next
    End Sub

    <Fact>
    Public Sub DownloadItemEndsTheDownloadWhenTheServerCannotBeReached()
        ' The flag is set first so the test can see the failure clear it; DownloadItem itself only
        ' ever clears it.
        Network.SetDownloadInProgress(True)
        ' ProgressVal 0 makes DownloadItem open the request, and GetResponse throws on the closed
        ' port before ProgressMax is read, so the stats come back as the {0, 0} that was passed
        ' in.
        Dim Stats As Integer() = Network.DownloadItem(ClosedURL & "/mini_installer.exe", "mini_installer.exe", Temp, True, 0, 0)
        Assert.Equal({0, 0}, Stats)
        Assert.False(Network.GetNetworkAvailable())
        Assert.False(Network.GetDownloadInProgress())
    End Sub

    <Fact>
    Public Sub DownloadItemMovesTheDownloadOnOnePartACall()
        ' At 200000 bytes and 65536-byte parts, the download needs at least four reads and then
        ' one that returns 0 to end it. Read may return less than a part, so the exact count can
        ' vary.
        Dim Installer(199999) As Byte
        ' A fixed seed gives the same bytes on every run, and any dropped or reordered part would
        ' not match them.
        Call New Random(1).NextBytes(Installer)
        Serve("mini_installer.exe", Installer)
        Network.SetDownloadInProgress(True)
        Dim Stats As Integer() = {0, 0}
        Dim Calls As Integer
        ' The loop ends when DownloadItem clears the flag after a read of 0 bytes, and each call
        ' is given back the stats the previous call returned.
        While Network.GetDownloadInProgress()
            Stats = Network.DownloadItem(ServerURL & "/mini_installer.exe", "mini_installer.exe", Temp, True, Stats(0), Stats(1))
            Calls += 1
        End While
        Assert.True(Calls > 1)
        ' Both entries equal the file size: ProgressMax is taken from ContentLength, which the
        ' test server sets, and ProgressVal adds up every read.
        Assert.Equal({Installer.Length, Installer.Length}, Stats)
        ' 200000 * 100 \ 200000 = 100; the product is computed as a Long, so large files cannot
        ' overflow it.
        Assert.Equal(100, Network.GetDownloadStatus())
        ' The last call closed the FileStream through SetDownloadInProgress(False), which flushes
        ' it, so the file can be read back whole.
        Assert.Equal(Installer, File.ReadAllBytes(Path.Combine(Temp, "mini_installer.exe")))
    End Sub

    <Fact>
    Public Sub StartShowsTheInstalledBuildAndClosingHidesToTheTray()
        ' A next check a day ahead means no update check is due while the labels are read.
        SetUpdater("InstalledBuild", 100)
        SetUpdater("NextCheck", Date.Now.AddDays(1))
        Dim Window As Main = Program()
        ' The test polls rather than reading the label once, because the label may be filled in
        ' after the window is created.
        Assert.True(WaitFor(Function() OnUi(Function() Window.InstalledBuild.Text) = "100"))
        ' Clean deleted Software\Chromium and the updater key, so there is no installed version
        ' and no latest build to show.
        Assert.Equal("not available", OnUi(Function() Window.InstalledVer.Text))
        Assert.Equal("not checked", OnUi(Function() Window.LatestBuild.Text))

        OnUi(Sub() Window.Close())
        ' Closing is expected to hide the window without disposing it, so the tray menu's open
        ' item can show it again.
        Assert.False(OnUi(Function() Window.Visible Or Window.IsDisposed))
        OnUi(Sub() Window.ToolStripOpen.PerformClick())
        Assert.True(OnUi(Function() Window.Visible))
    End Sub

    <Fact>
    Public Sub SettingsOpenWithTheStoredValuesAndOkWritesOnlyWhatChanged()
        ' It is stored as a string so that, with the interval left unchanged, the value read back
        ' after OK can be compared exactly.
        Dim NextCheck As String = Date.Now.AddDays(1).ToString()
        ' The Run value written below is built from this folder.
        SetValue(ShellFoldersKey, "Local AppData", LocalAppData)
        SetUpdater("Source", 1)
        SetUpdater("UpdateInterval", 7200)
        SetUpdater("CheckOnProgramStart", 1)
        SetUpdater("NextCheck", NextCheck)

        Dim Dialog As Settings = OpenSettings()
        OnUi(Sub()
                 ' The tray's open item is expected to be disabled while the dialog is open and
                 ' enabled again once OK closes it.
                 Assert.False(Program().ToolStripOpen.Enabled)
                 Assert.Equal(1, Dialog.ChooseSource.SelectedIndex)
                 ' The stored 7200 is expected to select index 3, and later index 4 writes 604800.
                 Assert.Equal(3, Dialog.ChooseInterval.SelectedIndex)
                 Assert.True(Dialog.CheckOnProgramStartBox.Checked)
                 Assert.False(Dialog.StartWithWinBox.Checked Or Dialog.QuitAfterUpdateBox.Checked)
                 Dialog.CheckOnProgramStartBox.Checked = False
                 Dialog.StartWithWinBox.Checked = True
                 Dialog.QuitAfterUpdateBox.Checked = True
                 Dialog.OK_Button.PerformClick()
             End Sub)
        Assert.True(OnUi(Function() Program().ToolStripOpen.Enabled))
        Assert.Equal(7200, Updater("UpdateInterval"))
        ' The interval did not change, so NextCheck must come back exactly as written.
        Assert.Equal(NextCheck, Updater("NextCheck"))
        Assert.Equal(0, Convert.ToInt32(Updater("CheckOnProgramStart")))
        Assert.Equal(1, Convert.ToInt32(Updater("QuitAfterUpdate")))
        ' Start with Windows writes a quoted path under LocalAppData\ChromiumUpdater, with
        ' -autorun -silent.
        Assert.Equal(String.Format("""{0}\ChromiumUpdater\chromeupd.exe"" -autorun -silent", LocalAppData), GetValue(RunKey, "Chromium Updater"))

        Dialog = OpenSettings()
        OnUi(Sub()
                 Assert.True(Dialog.StartWithWinBox.Checked)
                 Dialog.StartWithWinBox.Checked = False
                 Dialog.ChooseSource.SelectedIndex = 0
                 Dialog.ChooseInterval.SelectedIndex = 4
                 Dialog.OK_Button.PerformClick()
             End Sub)
        Assert.Equal(0, Convert.ToInt32(Updater("Source")))
        Assert.Equal(604800, Updater("UpdateInterval"))
        ' Changing the interval is expected to reset NextCheck to about now, so a check is due at
        ' once; the minute of slack covers the time the click takes.
        Assert.InRange(CDate(Updater("NextCheck")), Date.Now.AddMinutes(-1), Date.Now)
        ' Unchecking the box removes the Run value rather than leaving an empty one.
        Assert.Null(GetValue(RunKey, "Chromium Updater"))
    End Sub

    <Fact>
    Public Sub SettingsCancelWritesNothingAndADownloadLocksSourceAndInterval()
        Network.SetDownloadInProgress(True)
        Dim Dialog As Settings = OpenSettings()
        OnUi(Sub()
                 ' With a download in progress, source and interval are expected to be locked.
                 Assert.False(Dialog.ChooseSource.Enabled Or Dialog.ChooseInterval.Enabled)
                 Dialog.StartWithWinBox.Checked = True
                 Dialog.QuitAfterUpdateBox.Checked = True
                 Dialog.Cancel_Button.PerformClick()
             End Sub)
        ' The flag is shared static state, so it is reset straight away before later tests can see
        ' it.
        Network.SetDownloadInProgress(False)
        ' Cancel must leave both the QuitAfterUpdate value and the Run value unwritten, despite
        ' the ticked boxes.
        Assert.Null(Updater("QuitAfterUpdate"))
        Assert.Null(GetValue(RunKey, "Chromium Updater"))
    End Sub

    <Fact>
    Public Sub PluginBoxesCopyChromesPluginsIntoTheChromiumVersionFolderAndDeleteThem()
        SetValue(ShellFoldersKey, "Local AppData", LocalAppData)
        Dim Version As String = Path.Combine(LocalAppData, "Chromium", "Application", "5.0.100.0")
        WriteFile(Path.Combine(Version, "nacl64.exe"))
        Dim Dialog As Settings = OpenSettings()
        OnUi(Sub()
                 ' No plugin source folder exists yet, so both boxes are expected to be disabled.
                 Assert.False(Dialog.UseChromeFlashBox.Enabled Or Dialog.UseChromePdfBox.Enabled)
                 Dialog.Cancel_Button.PerformClick()
             End Sub)

        ' This is the plugin source folder, with a version folder of its own under LocalAppData.
        Dim Chrome As String = Path.Combine(LocalAppData, "Google", "Chrome", "Application", "4.0.0.0")
        Dim Plugin As Byte() = Text.Encoding.ASCII.GetBytes("plugin")
        Dim Plugins As String() = {"gcswf32.dll", "pdf.dll"}
        For Each Dll In Plugins
            WriteFile(Path.Combine(Chrome, Dll), Plugin)
            ' A copy left from before is replaced.
            WriteFile(Path.Combine(Version, Dll))
        Next
        ' On the first pass, checking the boxes copies the plugins over the empty copies; on the
        ' second, unchecking them deletes the copies, so the expected existence equals Use on each
        ' pass.
        For Each Use In {True, False}
            Dialog = OpenSettings()
            OnUi(Sub()
                     Assert.True(Dialog.UseChromeFlashBox.Enabled And Dialog.UseChromePdfBox.Enabled)
                     Dialog.UseChromeFlashBox.Checked = Use
                     Dialog.UseChromePdfBox.Checked = Use
                     Dialog.OK_Button.PerformClick()
                 End Sub)
            For Each Dll In Plugins
                Dim Copy As String = Path.Combine(Version, Dll)
                ' Comparing the contents, not just checking that the file exists, shows that the
                ' empty copy written earlier was replaced.
                Assert.Equal(Use, File.Exists(Copy) AndAlso File.ReadAllBytes(Copy).SequenceEqual(Plugin))
            Next
        Next
    End Sub

    <Fact>
    Public Sub UpdateCheckShowsTheNewBuildAndItsChangelogAndIsRecordedOnlyWhenTheServerAnswers()
        SetUpdater("InstalledBuild", 100)
        SetUpdater("DownloadedBuild", 101)
        SetUpdater("UpdateInterval", 21600)
        ' The revision ends in a line feed, and the label is still expected to read plain "101".
        Serve("continuous/win/LATEST/REVISION", Text.Encoding.ASCII.GetBytes("101" & vbLf))
        ' The message is URL-encoded; the status box is expected to show it decoded.
        Serve("snapshots/chromium-rel-xp/101/changelog.xml", Text.Encoding.ASCII.GetBytes("<log><logentry revision=""101""><msg>Fix%20a%20crash</msg></logentry></log>"))
        ' The program is given the test server through BUILD_SERVER, which Clean points at the
        ' closed port between tests.
        Environment.SetEnvironmentVariable("BUILD_SERVER", ServerURL)
        Dim Window As Main = ShowProgram()
        ' The NextCheck value is written after the window is open, and setting it a minute in the
        ' past makes a check due.
        SetUpdater("NextCheck", Date.Now.AddMinutes(-1))
        Assert.True(WaitFor(Function() CDate(Updater("NextCheck")) > Date.Now))
        ' With the 21600-second interval, a successful check sets NextCheck to LastChecked plus 6
        ' hours.
        Assert.Equal(CDate(Updater("LastChecked")).AddHours(6), CDate(Updater("NextCheck")))
        Assert.Equal("101", OnUi(Function() Window.LatestBuild.Text))
        Assert.Equal("Fix a crash", OnUi(Function() Window.StatusBox.Text))

        Environment.SetEnvironmentVariable("BUILD_SERVER", ClosedURL)
        Registry.CurrentUser.DeleteSubKeyTree(UpdaterKey)
        ' The deleted key makes the window show "not checked" again, and the closed server makes
        ' the next checks fail.
        Assert.True(WaitFor(Function() OnUi(Function() Window.LatestBuild.Text) = "not checked"))
        ' 1500 ms covers three of the window's half-second checks, so a failed check had time to
        ' write these values if it were going to.
        Thread.Sleep(1500)
        Assert.Null(Updater("LastChecked"))
        Assert.Null(Updater("NextCheck"))
    End Sub

    <Fact>
    Public Sub DownloadedInstallerWaitsForChromeToCloseThenInstalls()
        SetValue(ShellFoldersKey, "Local AppData", LocalAppData)
        SetValue("Software\Chromium", "pv", "5.0.100.0")
        Dim Versions As String = Path.Combine(LocalAppData, "Chromium", "Application")
        WriteFile(Path.Combine(Versions, "5.0.100.0", "nacl64.exe"))
        ' Older, though its parts have more digits than the new 5.0.101.0
        WriteFile(Path.Combine(Versions, "4.1.249.1064", "nacl64.exe"))
        ' With UseChromePdf set to 1, this pdf.dll is expected to reach the new version folder.
        WriteFile(Path.Combine(LocalAppData, "Google", "Chrome", "Application", "4.0.0.0", "pdf.dll"))
        SetUpdater("InstalledBuild", 100)
        SetUpdater("UseChromePdf", 1)
        Dim Installer As Byte() = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiniInstaller.exe"))
        Serve("continuous/win/LATEST/REVISION", Text.Encoding.ASCII.GetBytes("101"))
        Serve("continuous/win/LATEST/mini_installer.exe", Installer)
        File.Copy("/bin/sleep", Path.Combine(Temp, "chrome"), True)
        ' A copy of sleep named chrome runs for 60 seconds and stands for the browser that the
        ' install waits on.
        Dim Chrome As Process = Process.Start(Path.Combine(Temp, "chrome"), "60")
        Environment.SetEnvironmentVariable("BUILD_SERVER", ServerURL)
        Dim Window As Main = ShowProgram()
        Try
            SetUpdater("NextCheck", Date.Now.AddMinutes(-1))
            ' The download label reports the fetched update while chrome is still running.
            Assert.True(WaitFor(Function() OnUi(Function() Window.DownloadStatusLabel.Text).StartsWith("There is an update available!")))
            Assert.Equal(101, Updater("DownloadedBuild"))
            Assert.Equal(Installer, File.ReadAllBytes(Path.Combine(Temp, "mini_installer.exe")))
        Finally
            ' The Finally block kills the process even if an assertion fails; ending it is what
            ' lets the install go ahead.
            Chrome.Kill()
        End Try
        Assert.True(WaitFor(Function() OnUi(Function() Window.InstalledBuild.Text) = "101"))
        Assert.Equal("5.0.101.0", OnUi(Function() Window.InstalledVer.Text))
        Assert.Equal(101, Updater("InstalledBuild"))
        ' Both old version folders are expected to be removed, including 4.1.249.1064.
        Assert.False(Directory.Exists(Path.Combine(Versions, "5.0.100.0")))
        Assert.False(Directory.Exists(Path.Combine(Versions, "4.1.249.1064")))
        Assert.True(File.Exists(Path.Combine(Versions, "5.0.101.0", "pdf.dll")))

        ' The install's balloon goes by itself, and "Open Updater" then opens the hidden window again.
        OnUi(Sub() Window.Close())
        ' The click is retried inside the wait, because the window is expected to reopen only
        ' after the install's balloon has gone.
        Assert.True(WaitFor(Function() OnUi(Function()
                                                 Window.ToolStripOpen.PerformClick()
                                                 Return Window.Visible
                                             End Function)))
    End Sub

    <Fact>
    Public Sub QuitAfterUpdateEndsTheProgramOnceTheUpdateIsInstalled()
        SetValue(ShellFoldersKey, "Local AppData", LocalAppData)
        SetUpdater("InstalledBuild", 100)
        SetUpdater("QuitAfterUpdate", 1)
        Serve("continuous/win/LATEST/REVISION", Text.Encoding.ASCII.GetBytes("101"))
        Serve("continuous/win/LATEST/mini_installer.exe", File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiniInstaller.exe")))
        ' A program of its own, as the user starts it; only it is given the build server, and a temp
        ' folder of its own, where the test's window doesn't delete the files that it fails to fetch.
        Dim Start As New ProcessStartInfo("mono", String.Format("""{0}"" -autorun -silent", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "chromeupd.exe"))) With {.UseShellExecute = False}
        ' The separate process shares the user's registry with the test, so the values set above
        ' reach it.
        Start.EnvironmentVariables("BUILD_SERVER") = ServerURL
        Start.EnvironmentVariables("TEMP") = Directory.CreateDirectory(Path.Combine(Temp, "quit")).FullName
        Using UpdaterProcess As Process = Process.Start(Start)
            Try
                ' An exit code of 0 within 30 seconds shows that the program ended itself after
                ' the update.
                Assert.True(UpdaterProcess.WaitForExit(30000))
                Assert.Equal(0, UpdaterProcess.ExitCode)
            Finally
                ' This keeps a hung updater from outliving the test.
                If Not UpdaterProcess.HasExited Then UpdaterProcess.Kill()
            End Try
        End Using
        ' The install happened in the other process and is read back from the shared registry.
        Assert.Equal(101, Updater("InstalledBuild"))
    End Sub

    <Fact>
    Public Sub ExitUpdaterOrWindowsShuttingDownEndsTheProgramAndTakesItsIconOutOfTheTray()
        ' No update check runs: in this process an ended window's thread goes on, where a program's ends with it.
        SetUpdater("NextCheck", Date.Now.AddDays(1))
        Dim Window As Main = Program()
        OnUi(Sub() Window.ToolStripExit.PerformClick())
        ' Exit is expected to dispose the window and clear the tray icon, so no icon is left
        ' behind.
        Assert.True(Window.IsDisposed)
        Assert.Null(Window.NotifyIcon.Icon)

        ' Started again, the program lets Windows close it and go on shutting down.
        Window = Program()
        Dim Closing As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        ' OnFormClosing is protected, so it is called through reflection with the close reason
        ' that Windows gives at shutdown.
        OnUi(Sub() GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Window, {Closing}))
        ' Unlike a user's close, a shutdown close must not be cancelled into a hide.
        Assert.False(Closing.Cancel)
        Assert.True(Window.IsDisposed)
        Assert.Null(Window.NotifyIcon.Icon)
    End Sub

    ''' <summary>Opens the settings dialog from the tray menu, as the user does.</summary>
    Private Function OpenSettings() As Settings
        OnUi(Sub() Program().ToolStripSettings.PerformClick())
        ' Single fails the test if no Settings dialog opened, or if more than one did.
        Return OnUi(Function() Application.OpenForms.OfType(Of Settings)().Single())
    End Function

    ''' <summary>Opens the main window from the tray menu, so the program checks every half second.</summary>
    Private Function ShowProgram() As Main
        OnUi(Sub() Program().ToolStripOpen.PerformClick())
        ' The window is the one Program keeps, so the same instance is returned after the click.
        Return Program()
    End Function

End Class
