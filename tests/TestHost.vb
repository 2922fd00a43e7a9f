''' <summary>
''' What the tests share: the program, started once on a UI thread of its own as its start does it;
''' a folder served on loopback as the build server; and the folders and registry values the tests
''' write, cleared before and after each test.
''' </summary>
Friend Module TestHost

    ''' <summary>
    ''' Clean deletes this key's whole tree between tests.
    ''' </summary>
    Friend Const UpdaterKey As String = "Software\ChromiumUpdater"
    Friend Const ShellFoldersKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
    Friend Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>
    ''' Everything the tests write sits under one root, so Clean can remove it folder by folder.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "chromeupd-tests")
    Friend ReadOnly Served As String = Path.Combine(Root, "server")
    Friend ReadOnly LocalAppData As String = Path.Combine(Root, "local")
    Friend ReadOnly Temp As String = Path.Combine(Root, "temp")
    ''' <summary>
    ''' The module's fields are initialised once, so a single loopback server runs for all the
    ''' tests.
    ''' </summary>
    Friend ReadOnly ServerURL As String = StartServer()
    ''' <summary>
    ''' A port that was just probed as free and is left without a listener, so requests to it fail
    ''' as if no server could be reached.
    ''' </summary>
    Friend ReadOnly ClosedURL As String = "http://127.0.0.1:" & FreePort()
    Private Window As Main

    Private Function FreePort() As Integer
        ' Port 0 lets the system pick a free port; the listener is stopped at once, so only the
        ' port number is kept.
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Probe.Start()
        FreePort = CType(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
    End Function

    Private Function StartServer() As String
        Dim URL As String = "http://127.0.0.1:" & FreePort()
        Dim Listener As New Net.HttpListener
        Listener.Prefixes.Add(URL & "/")
        Listener.Start()
        Dim Server As New Thread(
            Sub()
                Do
                    Try
                        Dim Context As Net.HttpListenerContext = Listener.GetContext()
                        ' The request path is appended to the served folder, so Serve's relative
                        ' paths become the server's URLs.
                        Dim Item As String = Served & Context.Request.Url.AbsolutePath
                        If File.Exists(Item) Then
                            Dim Data As Byte() = File.ReadAllBytes(Item)
                            ' Setting the length lets the client read ContentLength, which
                            ' DownloadItem uses as ProgressMax.
                            Context.Response.ContentLength64 = Data.Length
                            Context.Response.OutputStream.Write(Data, 0, Data.Length)
                        Else
                            ' A missing file answers 404, so a request for it fails.
                            Context.Response.StatusCode = 404
                        End If
                        ' The response is closed even for a 404; any error in a request is dropped
                        ' and the loop waits for the next one.
                        Context.Response.Close()
                    Catch
                    End Try
                Loop
            End Sub) With {.IsBackground = True}
        Server.Start()
        Return URL
    End Function

    Friend Sub Serve(ByVal Item As String, ByVal Data As Byte())
        WriteFile(Path.Combine(Served, Item), Data)
    End Sub

    Friend Sub WriteFile(ByVal Item As String, Optional ByVal Data As Byte() = Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(Item))
        ' With no data, an empty marker file is written.
        File.WriteAllBytes(Item, If(Data, New Byte() {}))
    End Sub

    Friend Sub SetValue(ByVal Key As String, ByVal Name As String, ByVal Value As Object)
        ' Closing the key makes Mono write it to disk at once, where the installer stand-in reads it.
        Using Reg As RegistryKey = Registry.CurrentUser.CreateSubKey(Key)
            Reg.SetValue(Name, Value)
        End Using
    End Sub

    Friend Function GetValue(ByVal Key As String, ByVal Name As String) As Object
        Using Reg As RegistryKey = Registry.CurrentUser.OpenSubKey(Key)
            ' A missing key gives Nothing, the same result as a missing value.
            Return If(Reg Is Nothing, Nothing, Reg.GetValue(Name))
        End Using
    End Function

    Friend Sub SetUpdater(ByVal Name As String, ByVal Value As Object)
        SetValue(UpdaterKey, Name, Value)
    End Sub

    Friend Function Updater(ByVal Name As String) As Object
        Return GetValue(UpdaterKey, Name)
    End Function

    ''' <summary>The main window, created and run by the program's own My.Application; started again once it is disposed.</summary>
    Friend Function Program() As Main
        ' The window is started again after a test disposes it, as the exit tests do.
        If Window Is Nothing OrElse Window.IsDisposed Then
            Dim Started As New ManualResetEvent(False)
            Dim UI As New Thread(
                Sub()
                    ' Idle first fires once the message loop is running; the WaitOne(0) check
                    ' makes only that first call take the form, and Set releases the waiting test
                    ' thread.
                    AddHandler Application.Idle, Sub() If Not Started.WaitOne(0) Then Window = Global.Chromium_Updater.My.MyProject.Forms.Main : Started.Set()
                    ' Running the program's own application framework with no arguments creates
                    ' Main as a normal start does.
                    Global.Chromium_Updater.My.MyProject.Application.Run(New String() {})
                End Sub) With {.IsBackground = True}
            ' The UI thread needs a single-threaded apartment for the forms.
            UI.SetApartmentState(ApartmentState.STA)
            UI.Start()
            ' This blocks until Window has been set on the UI thread.
            Started.WaitOne()
        End If
        Return Window
    End Function

    Friend Sub OnUi(ByVal Action As Action)
        ' Invoke runs the action on the UI thread and waits, and it passes exceptions back, so a
        ' failed assertion inside it fails the test.
        Program().Invoke(Action)
    End Sub

    Friend Function OnUi(Of T)(ByVal Action As Func(Of T)) As T
        Return CType(Program().Invoke(Action), T)
    End Function

    Friend Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        ' The wait polls every 100 ms for up to 30 seconds and returns False instead of throwing,
        ' so the caller can assert on the result.
        Dim Deadline As Date = Date.Now.AddSeconds(30)
        While Not Condition()
            If Date.Now > Deadline Then Return False
            Thread.Sleep(100)
        End While
        Return True
    End Function

    Friend Sub Clean()
        Environment.SetEnvironmentVariable("BUILD_SERVER", ClosedURL)
        ' Downloads land in Temp, which this method keeps and empties.
        Environment.SetEnvironmentVariable("TEMP", Temp)
        ' Passing False means a missing key is not an error.
        Registry.CurrentUser.DeleteSubKeyTree(UpdaterKey, False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Chromium", False)
        ' Only these values are removed, since the Run and Shell Folders keys hold other values
        ' too.
        For Each Value In {({RunKey, "Chromium Updater"}), ({ShellFoldersKey, "Local AppData"})}
            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(Value(0), True)
                If Key IsNot Nothing Then Key.DeleteValue(Value(1), False)
            End Using
        Next
        For Each Folder In {Served, LocalAppData}
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Next
        Directory.CreateDirectory(Temp)
        ' Only the top-level files in Temp are deleted, so subfolders such as the one the separate
        ' process uses stay.
        For Each Item In Directory.GetFiles(Temp)
            File.Delete(Item)
        Next
    End Sub

End Module

''' <summary>
''' Runs a class's tests in the order they are written: the program's window, started once, carries
''' over from one test to the next.
''' </summary>
Public Class WrittenOrder
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of T As ITestCase)(ByVal TestCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements ITestCaseOrderer.OrderTestCases
        ' Method metadata tokens follow the order in which the methods are declared in the class,
        ' which gives the written order.
        Return TestCases.OrderBy(Function(TestCase) CType(TestCase.TestMethod.Method, IReflectionMethodInfo).MethodInfo.MetadataToken)
    End Function

End Class
