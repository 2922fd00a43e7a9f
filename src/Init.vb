' Shared helpers for an updater: an in-memory boot flag, command-line switch matching, per-user
' settings in the registry, and build-server URLs and downloads. GetSource picks one of two server
' layouts, and the URL builders and GetLatestBuild follow that choice. GetLatestBuild and
' GetStatusText pass a URL and file name to Network.DownloadItem, then read that file back from
' the TEMP folder and parse it. Getters turn failures into fixed defaults, and setters create the
' settings key and ignore errors. SetNextCheck derives its value from the stored LastChecked, so
' SetLastChecked must run before it.
Imports Microsoft.Win32

Public Class Init

    ''' <summary>
    ''' Every setting the updater owns lives under this key in HKEY_CURRENT_USER.
    ''' </summary>
    Const ChromiumUpdaterRegKey As String = "Software\ChromiumUpdater"

    'Boot Parameters
    Private Shared UpdateToInstall As Boolean

    ''' <summary>
    ''' The boot flag is held only in this shared field for the process lifetime and is never
    ''' written to the registry.
    ''' </summary>
    Friend Shared Function GetUpdateToInstall() As Boolean
        Return UpdateToInstall
    End Function

    Friend Shared Sub SetUpdateToInstall(ByVal State As Boolean)
        UpdateToInstall = State
    End Sub

    'Common
    Friend Shared Function GetParameterSet(ByVal Parameter As String) As Boolean
        ' Each argument has all hyphens removed and is lowercased, but the parameter is only
        ' lowercased, so callers pass the bare name. For example "-Silent" and "--silent" both
        ' match "silent", and "-auto-run" matches "autorun". The case-sensitive compare is
        ' harmless because both sides are already lowercase.
        For Each Cmd As String In My.Application.CommandLineArgs
            If String.Compare(Cmd.ToLower.Replace("-", ""), Parameter.ToLower, False) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Friend Shared Function GetLocalAppData() As String
        ' There is no Try here, so a missing key or value raises to the caller. GetChromeFlash and
        ' GetChromePdf catch that, but GetChromiumBinFolders does not.
        Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
        GetLocalAppData = Reg.GetValue("Local AppData").ToString()
        Reg.Close()
    End Function

    Friend Shared Function GetTempPath() As String
        GetTempPath = Environment.GetEnvironmentVariable("TEMP")
    End Function

    Friend Shared Function GetBuildServer() As String
        ' The two-operand If falls back to the default server only when the variable is not set at
        ' all.
        GetBuildServer = If(Environment.GetEnvironmentVariable("BUILD_SERVER"), "https://build.chromium.org/f/buildbot")
    End Function

    Friend Shared Function GetChromiumBinFolders() As String()
        ' Recursively finds every nacl64.exe under the Chromium folder. The loop then replaces
        ' each full path in place with its directory, giving one entry per match. A missing
        ' Chromium folder throws and is not caught.
        Dim Folders As String() = System.IO.Directory.GetFiles(GetLocalAppData() + "\Chromium", "nacl64.exe", IO.SearchOption.AllDirectories)
        For i As Integer = 0 To Folders.Length - 1
            Folders(i) = IO.Path.GetDirectoryName(Folders(i))
        Next
        Return Folders
    End Function

    'Update-Check
    Friend Shared Function GetInstalledVer() As String
        Try
            ' Any failure, such as the key not existing, yields "0" as the version text.
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Chromium")
            Dim Val As String = Reg.GetValue("pv").ToString()
            Reg.Close()
            GetInstalledVer = Val
        Catch
            GetInstalledVer = "0"
        End Try
    End Function

    Friend Shared Function GetInstalledBuild() As Integer
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' If the key exists but the value does not, Convert.ToInt32(Nothing) gives 0. If the
            ' key itself is missing, the Catch also gives 0, so 0 means "nothing recorded".
            Dim Value As Integer = Convert.ToInt32(Reg.GetValue("InstalledBuild"))
            Reg.Close()
            GetInstalledBuild = Value
        Catch
            GetInstalledBuild = 0
        End Try
    End Function

    Friend Shared Sub SetInstalledBuild(ByVal InstalledBuild As Integer)
        Try
            ' CreateSubKey opens the key or creates it, so the first write on a fresh profile
            ' succeeds.
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("InstalledBuild", InstalledBuild)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetLatestBuild() As Integer
        Dim TempPath As String = GetTempPath()
        ' The download is attempted before the availability check. Offline, the method returns 0
        ' without reading whatever file may already be in TEMP.
        Network.DownloadItem(GetLatestVersionFileURL, "latest", TempPath, False, 0, 0)
        If Network.GetNetworkAvailable() = False Then
            Return 0
        End If
        Try
            Dim Content As String = Nothing
            ' The file is read byte by byte, dropping line feeds (10) so a trailing newline does
            ' not break the integer parse. For example "48213\n" becomes "48213", which gives
            ' 48213. Each byte maps to one Char. An empty file leaves Content as Nothing, and
            ' ToInt32 turns that into 0. Non-numeric text throws and also yields 0.
            Dim FS As IO.FileStream = IO.File.OpenRead(TempPath + "\latest")
            While FS.Position < FS.Length
                Dim Zahl As Byte = Convert.ToByte(FS.ReadByte)
                If Zahl <> 10 Then
                    Content += Convert.ToChar(Zahl)
                End If
            End While
            FS.Close()
            Return Convert.ToInt32(Content)
        Catch
            Return 0
        End Try
    End Function

    Friend Shared Function GetStatusText(ByVal BuildVer As Integer) As String
        ' Unlike GetLatestBuild, this checks the network before downloading.
        If Network.GetNetworkAvailable() = False Then
            Return ""
        End If

        Dim TempPath As String = GetTempPath()
        ' The changelog always comes from the snapshot tree for BuildVer, whatever GetSource
        ' returns.
        Network.DownloadItem(GetSnapshotURL(BuildVer) + "/changelog.xml", "changelog.xml", TempPath, False, 0, 0)
        Try
            Dim Content As String = Nothing
            Dim FS As IO.FileStream = IO.File.OpenRead(TempPath + "\changelog.xml")
            While FS.Position < FS.Length
                Dim Zahl As Byte = Convert.ToByte(FS.ReadByte)
                Content += Convert.ToChar(Zahl)
            End While
            FS.Close()
            ' The code cuts from revision="N" to that entry's first "msg". Skipping 4 characters
            ' passes "msg>", and the text is cut before "</msg>". For example, with revision 500
            ' and `revision="500"><msg>Fix%20crash</msg>`, the result is "Fix crash". If any
            ' marker is missing, IndexOf returns -1, Substring throws, and "" is returned.
            Dim Suchstr As String = String.Format("revision=""{0}""", BuildVer)
            Dim SetPos As Integer = Content.IndexOf(Suchstr)
            Content = Content.Substring(SetPos)
            Suchstr = "msg"
            SetPos = Content.IndexOf(Suchstr)
            Content = Content.Substring(SetPos + 4)
            Suchstr = "</msg>"
            SetPos = Content.IndexOf(Suchstr)
            Content = Content.Substring(0, SetPos)
            ' Only %20 is decoded; other escapes stay as they are.
            Content = Content.Replace("%20", " ")
            Return Content
        Catch
            Return ""
        End Try
    End Function

    Friend Shared Function GetLastChecked() As Date
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' The stored value is converted to Date implicitly. A missing key lands in the Catch
            ' and returns the fixed fallback.
            Dim Value As Date = Reg.GetValue("LastChecked")
            Reg.Close()
            GetLastChecked = Value
        Catch
            GetLastChecked = "01.01.2010 12:00:00"
        End Try
    End Function

    Friend Shared Sub SetLastChecked(ByVal LastChecked As Date)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("LastChecked", LastChecked)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetNextCheck() As Date
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            Dim Value As Date = Reg.GetValue("NextCheck")
            Reg.Close()
            GetNextCheck = Value
        Catch
            GetNextCheck = "01.01.2010 12:00:00"
        End Try
    End Function

    Friend Shared Sub SetNextCheck()
        Dim LastChecked As Date = GetLastChecked()
        Dim NextCheck As Date
        Dim UpdateInterval As Integer = GetUpdateInterval()
        ' The interval is in seconds: 3600 adds 1 hour, 21600 adds 6 hours, 43200 adds 12 hours,
        ' 604800 adds 7 days and 2592000 adds 30 days. Any other value, including the 86400
        ' default and 0, adds one day. For example, LastChecked at 10:00 with 21600 gives 16:00.
        If UpdateInterval = 3600 Then
            NextCheck = LastChecked.AddHours(1)
        ElseIf UpdateInterval = 21600 Then
            NextCheck = LastChecked.AddHours(6)
        ElseIf UpdateInterval = 43200 Then
            NextCheck = LastChecked.AddHours(12)
        ElseIf UpdateInterval = 604800 Then
            NextCheck = LastChecked.AddDays(7)
        ElseIf UpdateInterval = 2592000 Then
            NextCheck = LastChecked.AddDays(30)
        Else
            NextCheck = LastChecked.AddDays(1)
        End If
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("NextCheck", NextCheck)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetDownloadedBuild() As Integer
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' Same defaulting as GetInstalledBuild: a missing value or missing key both give 0.
            Dim Value As Integer = Convert.ToInt32(Reg.GetValue("DownloadedBuild"))
            Reg.Close()
            GetDownloadedBuild = Value
        Catch
            GetDownloadedBuild = 0
        End Try
    End Function

    Friend Shared Sub SetDownloadedBuild(ByVal DownloadedBuild As Integer)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("DownloadedBuild", DownloadedBuild)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetLatestVersionFileURL() As String
        ' Only Source 1 selects the snapshot layout. Every other value, including the 0 default,
        ' selects the continuous layout.
        Dim Source As Byte = GetSource()
        If Source = 1 Then
            Return GetBuildServer() + "/snapshots/chromium-rel-xp/LATEST"
        Else
            Return GetBuildServer() + "/continuous/win/LATEST/REVISION"
        End If
    End Function

    Friend Shared Function GetSnapshotURL(ByVal BuildVer As Integer) As String
        Return GetBuildServer() + "/snapshots/chromium-rel-xp/" + BuildVer.ToString
    End Function

    Friend Shared Function GetDownloadURL(ByVal BuildVer As Integer) As String
        Dim Source As Byte = GetSource()
        If Source = 1 Then
            Return GetSnapshotURL(BuildVer) + "/mini_installer.exe"
        Else
            ' The continuous layout ignores BuildVer and always points at the LATEST installer.
            Return GetBuildServer() + "/continuous/win/LATEST/mini_installer.exe"
        End If
    End Function
    Friend Shared Function GetSource() As Byte
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' A stored value above 255 overflows Convert.ToByte and lands in the Catch as 0, which
            ' selects the continuous layout.
            Dim Value As Byte = Convert.ToByte(Reg.GetValue("Source"))
            Reg.Close()
            GetSource = Value
        Catch
            GetSource = 0
        End Try
    End Function

    Friend Shared Sub SetSource(ByVal Source As Byte)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("Source", Source)
            Reg.Close()
        Catch
        End Try
    End Sub

    'General Settings
    Friend Shared Function GetUpdateInterval() As Integer
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' A missing value in an existing key gives 0, while a missing key gives 86400.
            ' SetNextCheck treats both as one day.
            Dim Value As Integer = Convert.ToInt32(Reg.GetValue("UpdateInterval"))
            Reg.Close()
            GetUpdateInterval = Value
        Catch
            GetUpdateInterval = 86400
        End Try
    End Function

    Friend Shared Sub SetUpdateInterval(ByVal UpdateInterval As Integer)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Reg.SetValue("UpdateInterval", UpdateInterval)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetStartWithWin() As Boolean
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            ' A missing entry reads as "", which is reported as False.
            Dim Value As String = Reg.GetValue("Chromium Updater", "").ToString()
            Reg.Close()
            ' Comparing a String to Nothing treats Nothing as empty, so any non-empty command
            ' reports True, whatever path it holds.
            Return Value <> Nothing
        Catch
            Return False
        End Try
    End Function

    Friend Shared Sub SetStartWithWin(ByVal SetStartWithWin As Boolean)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Select Case SetStartWithWin
                Case True
                    ' The entry launches the exe under LocalAppData\ChromiumUpdater with -autorun
                    ' -silent. GetParameterSet matches these as "autorun" and "silent".
                    Reg.SetValue("Chromium Updater", String.Format("""{0}\ChromiumUpdater\chromeupd.exe"" -autorun -silent", GetLocalAppData()))
                Case Else
                    ' Turning autostart off when no entry exists is a no-op.
                    Reg.DeleteValue("Chromium Updater", False)
            End Select
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetCheckOnProgramStart() As Boolean
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' Flags are stored as bytes 1 and 0. Any other byte falls out of the Select without a
            ' Return, so the function yields False.
            Dim Value As Byte = Convert.ToByte(Reg.GetValue("CheckOnProgramStart"))
            Reg.Close()
            Select Case Value
                Case 0
                    Return False
                Case 1
                    Return True
            End Select
        Catch
            Return False
        End Try
    End Function

    Friend Shared Sub SetCheckOnProgramStart(ByVal CheckOnProgramStart As Boolean)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            ' True is written as 1 and False as 0, matching what GetCheckOnProgramStart accepts.
            Dim ValOut As Byte
            Select Case CheckOnProgramStart
                Case True
                    ValOut = 1
                Case Else
                    ValOut = 0
            End Select
            Reg.SetValue("CheckOnProgramStart", ValOut)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetQuitAfterUpdate() As Boolean
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' Decoded like GetCheckOnProgramStart: only 1 is True.
            Dim Value As Byte = Convert.ToByte(Reg.GetValue("QuitAfterUpdate"))
            Reg.Close()
            Select Case Value
                Case 0
                    Return False
                Case 1
                    Return True
            End Select
        Catch
            Return False
        End Try
    End Function

    Friend Shared Sub SetQuitAfterUpdate(ByVal QuitAfterUpdate As Boolean)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Dim ValOut As Byte
            Select Case QuitAfterUpdate
                Case True
                    ValOut = 1
                Case Else
                    ValOut = 0
            End Select
            Reg.SetValue("QuitAfterUpdate", ValOut)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetChromeFlash() As String
        Dim FlashPath As String()
        Try
            ' Returns the first gcswf32.dll found anywhere under the Chrome folder. No match
            ' indexes an empty array and returns Nothing, and so does a missing folder.
            FlashPath = System.IO.Directory.GetFiles(GetLocalAppData() + "\Google\Chrome", "gcswf32.dll", IO.SearchOption.AllDirectories)
            Return FlashPath(0)
        Catch
            Return Nothing
        End Try
    End Function

    Friend Shared Function GetUseChromeFlash() As Boolean
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' Decoded like the other byte flags: only 1 is True.
            Dim Value As Byte = Convert.ToByte(Reg.GetValue("UseChromeFlash"))
            Reg.Close()
            Select Case Value
                Case 0
                    Return False
                Case 1
                    Return True
            End Select
        Catch
            Return False
        End Try
    End Function

    Friend Shared Sub SetUseChromeFlash(ByVal UseChromeFlash As Boolean)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Dim ValOut As Byte
            Select Case UseChromeFlash
                Case True
                    ValOut = 1
                Case Else
                    ValOut = 0
            End Select
            Reg.SetValue("UseChromeFlash", ValOut)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Function GetChromePdf() As String
        Dim PdfPath As String()
        Try
            ' Same search as GetChromeFlash, but for pdf.dll. The first match is returned, or
            ' Nothing when none exists.
            PdfPath = System.IO.Directory.GetFiles(GetLocalAppData() + "\Google\Chrome", "pdf.dll", IO.SearchOption.AllDirectories)
            Return PdfPath(0)
        Catch
            Return Nothing
        End Try
    End Function

    Friend Shared Function GetUseChromePdf() As Boolean
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(ChromiumUpdaterRegKey)
            ' Decoded like the other byte flags: only 1 is True.
            Dim Value As Byte = Convert.ToByte(Reg.GetValue("UseChromePdf"))
            Reg.Close()
            Select Case Value
                Case 0
                    Return False
                Case 1
                    Return True
            End Select
        Catch
            Return False
        End Try
    End Function

    Friend Shared Sub SetUseChromePdf(ByVal UseChromePdf As Boolean)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            Dim ValOut As Byte
            Select Case UseChromePdf
                Case True
                    ValOut = 1
                Case Else
                    ValOut = 0
            End Select
            Reg.SetValue("UseChromePdf", ValOut)
            Reg.Close()
        Catch

        End Try
    End Sub

    Friend Shared Sub ResetNextCheck(ByVal TimeUntilNextCheck As Byte)
        Try
            Dim Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(ChromiumUpdaterRegKey)
            ' Sets NextCheck to now plus the given minutes. The Byte parameter limits this to
            ' 0–255 minutes. The result replaces the interval-based value until SetNextCheck runs
            ' again.
            Reg.SetValue("NextCheck", System.DateTime.Now.AddMinutes(TimeUntilNextCheck))
            Reg.Close()
        Catch

        End Try
    End Sub

End Class
