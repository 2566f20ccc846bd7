'Each test runs the built updater under Mono as a user does: a fresh install folder, its own HOME and temp
'folder, and an HTTP server on 127.0.0.1 that the test starts and that serves what the test needs.
Public Class UpdaterTests
    ''' <summary>
    ''' The name of the folder above the test binaries' own folder, i.e. the build configuration:
    ''' run from tests/bin/Debug/&lt;framework&gt;/, this gives Debug, so the updater and other
    ''' projects are read from the same configuration.
    ''' </summary>
    Private Shared ReadOnly Built As String = New DirectoryInfo(AppContext.BaseDirectory).Parent.Name
    ''' <summary>
    ''' Four levels up from tests/bin/&lt;configuration&gt;/&lt;framework&gt;/ is the repository
    ''' root.
    ''' </summary>
    Private Shared ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' These bytes are both packed into the served zip and compared against the installed file, so
    ''' a byte-for-byte match proves the zip entry was extracted unchanged.
    ''' </summary>
    Private Shared ReadOnly StandIn As Byte() = File.ReadAllBytes(Path.Combine(RepoRoot, "stubs/FareScanner/bin", Built, "net48/FareScanner.exe"))

    ''' <summary>
    ''' Both AppLaunch values are expected to start the installed program, so one test covers both.
    ''' </summary>
    <Theory>
    <InlineData("0")>
    <InlineData("2")>
    Public Sub WholeUpdateInstallsMakesShortcutCleansUpAndStartsProgram(appLaunch As String)
        Using run As New UpdaterRun(appLaunch, 200, MakeZip(("FareScanner.exe", StandIn), ("data/fares.txt", {65})))
            ' Old files are placed first, so the test shows they are overwritten and that a
            ' download folder that already held a zip is still removed.
            run.PlaceStaleFiles()
            run.Start()
            Assert.True(run.Updater.WaitForExit(60000))
            Assert.Equal(StandIn, File.ReadAllBytes(run.InstalledExe))
            Assert.Equal("A", File.ReadAllText(Path.Combine(run.Install, "data/fares.txt")))
            Assert.Equal({"TargetPath=" & run.InstalledExe, "WorkingDirectory=" & run.Install}, File.ReadAllLines(run.Shortcut))
            Assert.False(Directory.Exists(run.DownloadFolder))
            ' Output.Result blocks until the redirected standard output reaches its end.
            Assert.Contains("FareScanner started in " & run.Install, run.Output.Result)
        End Using
    End Sub

    <Fact>
    Public Sub AppLaunchOneSaysInstalledAndClosesAfterOkWithoutStartingProgram()
        Using run As New UpdaterRun("1", 200, MakeZip(("FareScanner.exe", StandIn)))
            run.Start()
            ' Exit code 0 means xdotool found a window titled exactly FareScanner, focused it and
            ' sent Return to dismiss it.
            Assert.Equal(0, run.XDoTool("search --sync --name ^FareScanner$ windowfocus --sync %1 key Return"))
            Assert.True(run.Updater.WaitForExit(20000))
            Assert.True(File.Exists(run.Shortcut))
            Assert.DoesNotContain("FareScanner started", run.Output.Result)
        End Using
    End Sub

    <Fact>
    Public Sub FailedDownloadKeepsOldProgramAndShortcutAndStaysOpen()
        Using run As New UpdaterRun("0", 404, {})
            run.PlaceStaleFiles()
            run.Start()
            ' Answered is set once the server has received the request, so the updater has reached
            ' the download step.
            Assert.True(run.Answered.Wait(30000))
            ' False here means the updater is still open four seconds after the 404.
            Assert.False(run.Updater.WaitForExit(4000))
            Assert.Equal("stale", File.ReadAllText(run.InstalledExe))
            Assert.Equal("stale", File.ReadAllText(run.Shortcut))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadThatIsNotAZipKeepsOldProgramAndShortcut()
        Using run As New UpdaterRun("0", 200, {65})
            run.PlaceStaleFiles()
            run.Start()
            Assert.True(run.Answered.Wait(30000))
            ' The result is ignored: the test accepts either outcome and only checks the files.
            run.Updater.WaitForExit(4000)
            Assert.Equal("stale", File.ReadAllText(run.InstalledExe))
            Assert.Equal("stale", File.ReadAllText(run.Shortcut))
        End Using
    End Sub

    <Fact>
    Public Sub ZipEntryOutsideInstallFolderIsRefusedAndUpdateStops()
        ' The first entry resolves to Folder/outside.txt, one level above the install folder.
        Using run As New UpdaterRun("0", 200, MakeZip(("../outside.txt", {65}), ("FareScanner.exe", StandIn)))
            run.Start()
            run.Updater.WaitForExit(20000)
            Assert.False(File.Exists(Path.Combine(run.Install, "../outside.txt")))
            ' No old files were placed, so a missing shortcut means the update stopped before
            ' making one.
            Assert.False(File.Exists(run.Shortcut))
        End Using
    End Sub

    <Fact>
    Public Sub CancelQuitsBeforeAnythingIsInstalled()
        ' Status 0 holds the answer back until Dispose, so the updater is still waiting on its
        ' download when the window is clicked.
        Using run As New UpdaterRun("0", 0, {})
            run.Start()
            Assert.True(run.Answered.Wait(30000))
            Assert.Equal(0, run.XDoTool("search --sync --name ""^Update Tool$"" mousemove --window %1 617 199 click 1"))
            Assert.True(run.Updater.WaitForExit(10000))
            ' No old files were placed, so any FareScanner.exe here would have come from an
            ' install.
            Assert.False(File.Exists(run.InstalledExe))
        End Using
    End Sub

    Private Shared Function MakeZip(ParamArray entries() As (Name As String, Data As Byte())) As Byte()
        Using buffer As New MemoryStream()
            Using archive As New ZipArchive(buffer, ZipArchiveMode.Create)
                For Each entry In entries
                    Using stream = archive.CreateEntry(entry.Name).Open()
                        stream.Write(entry.Data)
                    End Using
                Next
            End Using
            Return buffer.ToArray()
        End Using
    End Function

    'One updater run: its folders, its server (status 0 holds the answer back until the run ends) and its process
    Private Class UpdaterRun
        Implements IDisposable

        ''' <summary>
        ''' Each run gets its own new temp folder, which Dispose deletes with everything under it.
        ''' </summary>
        Private ReadOnly Folder As String = Directory.CreateTempSubdirectory("updater-test").FullName
        Private ReadOnly Server As New HttpListener()
        Private ReadOnly Released As New ManualResetEventSlim()
        Public ReadOnly Answered As New ManualResetEventSlim()
        ''' <summary>
        ''' The updater takes its install location from its own folder, so the paths built here must
        ''' match where it copies itself, and where HOME and TMPDIR are set in Start.
        ''' </summary>
        Public ReadOnly Install As String = Path.Combine(Folder, "install")
        Public ReadOnly InstalledExe As String = Path.Combine(Install, "FareScanner.exe")
        Public ReadOnly Shortcut As String = Path.Combine(Folder, "home/Desktop/FareScanner.lnk")
        Public ReadOnly DownloadFolder As String = Path.Combine(Folder, "tmp/FareScannerUpdate")
        Public Updater As Process
        Public Output As Task(Of String)

        Public Sub New(appLaunch As String, status As Integer, zip As Byte())
            ' Port 0 lets the system pick a free port; the listener is stopped at once so
            ' HttpListener can bind the same number.
            Dim port = New Sockets.TcpListener(IPAddress.Loopback, 0)
            port.Start()
            ' HttpListener prefixes must end with "/".
            Server.Prefixes.Add($"http://127.0.0.1:{CType(port.LocalEndpoint, IPEndPoint).Port}/")
            port.Stop()
            Server.Start()
            ' Serve answers exactly one request, on a background task.
            Task.Run(Sub() Serve(status, zip))
            Directory.CreateDirectory(Install)
            Directory.CreateDirectory(Path.GetDirectoryName(Shortcut))
            ' Created here so that PlaceStaleFiles can write an old zip into it.
            Directory.CreateDirectory(DownloadFolder)
            ' The updater and WScriptShell.dll are copied side by side so the updater finds the
            ' library in its own folder.
            For Each program In {Path.Combine(RepoRoot, "src/bin", Built, "net48/FareScannerUpdateTool.exe"), Path.Combine(RepoRoot, "stubs/WScriptShell/bin", Built, "net48/WScriptShell.dll")}
                File.Copy(program, Path.Combine(Install, Path.GetFileName(program)))
            Next
            File.WriteAllText(Path.Combine(Install, "FareScannerUpdateTool.exe.config"), $"<configuration><appSettings><add key=""DownloadURL"" value=""{Server.Prefixes.First()}FareScanner.zip"" /><add key=""AppLaunch"" value=""{appLaunch}"" /></appSettings></configuration>")
        End Sub

        Private Sub Serve(status As Integer, zip As Byte())
            Dim context = Server.GetContext()
            Answered.Set()
            ' Status 0 waits until Dispose sets Released, then answers 404.
            If status = 0 Then Released.Wait()
            context.Response.StatusCode = If(status = 0, 404, status)
            ' The body is sent whatever the status, so a 404 still carries the bytes given.
            context.Response.OutputStream.Write(zip)
            context.Response.Close()
        End Sub

        Public Sub PlaceStaleFiles()
            ' Every old file holds the text "stale", which the failure tests read back to show
            ' nothing was replaced.
            For Each stale In {InstalledExe, Shortcut, Path.Combine(DownloadFolder, "FareScanner.zip")}
                File.WriteAllText(stale, "stale")
            Next
        End Sub

        Public Sub Start()
            Dim info As New ProcessStartInfo("mono", "FareScannerUpdateTool.exe") With {.WorkingDirectory = Install, .RedirectStandardOutput = True}
            info.Environment("HOME") = Path.Combine(Folder, "home")
            info.Environment("TMPDIR") = Path.Combine(Folder, "tmp")
            ' Only HOME and TMPDIR point into this run's folder; the runner's own XDG_CONFIG_HOME
            ' is not passed on.
            info.Environment.Remove("XDG_CONFIG_HOME")
            Updater = Process.Start(info)
            ' Reading starts at once, so a full output pipe cannot block the updater.
            Output = Updater.StandardOutput.ReadToEndAsync()
        End Sub

        Public Function XDoTool(arguments As String) As Integer
            Using tool = Process.Start("xdotool", arguments)
                ' After a timeout the tool is killed and then waited on, so that ExitCode can be
                ' read.
                If Not tool.WaitForExit(20000) Then tool.Kill()
                tool.WaitForExit()
                Return tool.ExitCode
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Order matters: the updater is stopped, then Released lets a held-back Serve finish
            ' before the server closes and the folder is deleted.
            If Updater IsNot Nothing AndAlso Not Updater.HasExited Then Updater.Kill()
            Updater?.Dispose()
            Released.Set()
            Server.Close()
            Directory.Delete(Folder, True)
        End Sub
    End Class
End Class
