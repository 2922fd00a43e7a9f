''' <summary>
''' Stand-in for the browser's installer (mini_installer.exe), which can't be had here. It installs
''' for the current user as the real one would: the build the updater recorded as downloaded goes
''' into Local AppData\Chromium\Application\5.0.N.0, and HKCU\Software\Chromium "pv" names it.
''' </summary>
Module MiniInstaller

    Sub Main()
        Dim Build As Object = Registry.CurrentUser.OpenSubKey("Software\ChromiumUpdater").GetValue("DownloadedBuild")
        Dim Version As String = String.Format("5.0.{0}.0", Build)
        Dim LocalAppData As String = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Local AppData").ToString()
        Dim Folder As String = IO.Path.Combine(LocalAppData, "Chromium", "Application", Version)
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllBytes(IO.Path.Combine(Folder, "nacl64.exe"), New Byte() {})
        Using Reg As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Chromium")
            Reg.SetValue("pv", Version)
        End Using
    End Sub

End Module
