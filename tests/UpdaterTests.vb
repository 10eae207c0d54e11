' Runs the built updater as its own Mono process against a local server script, then checks the
' files and the log it leaves behind. The constructor copies the updater build into a private app
' folder, along with a main program that records each start in a ".started.txt" file beside
' itself, and creates the served and temp folders. Dispose kills the server and deletes
' everything. Each test lays out what the server offers, and RunUpdater then writes Version.txt,
' starts the server and the updater, waits, and returns the log. In these tests a middle field of
' True in Version.txt leads to a partial update and False to the full setup.
Imports System.Diagnostics
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

' The updater's jobs: the built exe runs as a process from a copy in a temp folder, started with
' its seven arguments (wait 0 s, no question, close when done) and pointed at the update server
' stand-in over a folder that the test lays out; the tests read the log that it writes.
Public Class UpdaterTests
    Implements IDisposable

    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "ice-updater-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The server is given root/server, so files placed here are offered under its Download/V 2
    ''' path.
    ''' </summary>
    Private ReadOnly served As String = Path.Combine(root, "server", "Download", "V 2")
    Private ReadOnly app As String = Path.Combine(root, "app")
    Private ReadOnly docs As String = Path.Combine(root, "docs")
    Private ReadOnly temp As String = Path.Combine(root, "temp")
    Private ReadOnly mainProgram As String = Path.Combine(app, "ICE - Ideal Clipboard Expander.exe")
    Private server As Process

    Public Sub New()
        Dim built As String = Setting("UpdaterFolder")
        For Each folder As String In Directory.GetDirectories(built, "*", SearchOption.AllDirectories)
            ' Folders are created first because File.Copy does not create missing parent folders;
            ' Replace maps each built path onto the app folder.
            Directory.CreateDirectory(folder.Replace(built, app))
        Next
        For Each file As String In Directory.GetFiles(built, "*", SearchOption.AllDirectories)
            IO.File.Copy(file, file.Replace(built, app))
        Next
        IO.File.Copy(Setting("StandIn"), mainProgram)
        Directory.CreateDirectory(Path.Combine(served, "PartialUpdate"))
        Directory.CreateDirectory(temp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If server IsNot Nothing Then server.Kill()
        Directory.Delete(root, True)
    End Sub

    Private Shared Function Setting(key As String) As String
        ' The values come from AssemblyMetadata attributes on the test assembly. First throws if a
        ' key is missing, and GetFullPath resolves a relative value against the current directory.
        Return Path.GetFullPath(GetType(UpdaterTests).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)().First(Function(a) a.Key = key).Value)
    End Function

    ' Starts the server stand-in and the updater, waits (at most a minute, or the given seconds) until the
    ' updater has closed itself or its log ends with the closing line, then ends it. Returns the log.
    Private Function RunUpdater(versionFile As String, culture As String, closingLine As String, Optional ByRef stayedOpen As Boolean = False, Optional seconds As Integer = 60) As String
        IO.File.WriteAllText(Path.Combine(served, "Version.txt"), versionFile)
        ' Port 0 lets the system choose a free port, and the listener is stopped at once so the
        ' server script can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("sh", $"""{Setting("UpdateServer")}"" ""{Path.Combine(root, "server")}"" {port}") With {.UseShellExecute = False})
        ' Tries up to 50 times, 200 ms apart (about 10 s), until the server accepts a connection.
        ' If it never does, the updater still starts and cannot reach it.
        For attempt As Integer = 1 To 50
            Try
                Using New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next

        Dim start As New ProcessStartInfo("mono", $"""{Path.Combine(app, "ICEIdealClipboardExpanderUpdater.exe")}"" ""{mainProgram}"" ""{docs}"" 1 0 False True {culture}") With {.UseShellExecute = False}
        ' The homepage variable sends the updater's requests to the local server. TMPDIR makes the
        ' temp path resolve to the test's temp folder, which is why downloads land in
        ' temp/ICE-Update.
        start.EnvironmentVariables("ICE_UPDATER_HOMEPAGE") = "http://127.0.0.1:" & port
        start.EnvironmentVariables("TMPDIR") = temp
        Dim log As String = Path.Combine(app, "ICEIdealClipboardExpanderUpdater - Updater.log")
        Using updater As Process = Process.Start(start)
            Dim deadline As Date = Now.AddSeconds(seconds)
            ' Checked every 300 ms, the wait ends on exit, on the deadline, or when the trimmed
            ' log ends with closingLine. An empty closingLine matches any existing log at once,
            ' but if the log path is a directory, File.Exists is false and only exit or the
            ' deadline end the wait.
            Do Until updater.WaitForExit(300) OrElse Now > deadline OrElse (IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).TrimEnd().EndsWith(closingLine))
            Loop
            ' A process still running here means the updater kept its window open; it is killed so
            ' it does not outlive the test.
            stayedOpen = Not updater.HasExited
            If stayedOpen Then updater.Kill()
        End Using
        Return If(IO.File.Exists(log), IO.File.ReadAllText(log).TrimEnd(), "")
    End Function

    <Fact>
    Public Sub NewVersionFormIsShownAndNoPackageOnlineCancelsTheUpdate()
        Dim stayedOpen As Boolean
        ' PartialUpdate is left empty and no setup is served, so the updater must report both
        ' missing and cancel. The log separates lines with CRLF, hence vbCrLf in the expected
        ' text.
        Dim log As String = RunUpdater("2.1.0.0|True|Faster expanding.", "en-US", "Update of ICE completed with errors!", stayedOpen)
        Assert.Contains("Download Version: 2.1.0.0" & vbCrLf & vbCrLf & "Faster expanding.", log)
        Assert.Contains("Update kind: ""Partial update""", log)
        Assert.Contains("Neither ""Programm.zip"" nor ""ICE - Ideal Clipboard Expander_Setup.exe"" available online" & vbCrLf & "The update was cancelled.", log)
        Assert.EndsWith("Update of ICE completed with errors!", log)
        Assert.True(stayedOpen)
    End Sub

    <Fact>
    Public Sub LogThatCannotBeSavedDoesNotCrashTheUpdater()
        ' A directory with the log's name makes every write to the log fail. The updater must
        ' still be running after 15 s rather than having crashed.
        Directory.CreateDirectory(Path.Combine(app, "ICEIdealClipboardExpanderUpdater - Updater.log"))
        Dim stayedOpen As Boolean
        RunUpdater("2.1.0.0|True|Faster expanding.", "en-US", "", stayedOpen, 15)
        Assert.True(stayedOpen)
    End Sub

    <Fact>
    Public Sub PartialUpdateInstallsFoldersAndFilesAndRestartsTheProgram()
        ' Two folders must land in docs and the loose dll in the app folder. A help folder absent
        ' from the package is logged as skipped, the temp work folder is removed, and the main
        ' program is started again.
        Dim package As String = Path.Combine(root, "package")
        Directory.CreateDirectory(Path.Combine(package, "ICE-Archiv Hilfe de-DE", "Kapitel"))
        IO.File.WriteAllText(Path.Combine(package, "ICE-Archiv Hilfe de-DE", "Kapitel", "Hilfe.zip"), "hilfe")
        Directory.CreateDirectory(Path.Combine(package, "ICE-Hintergrundbilder"))
        IO.File.WriteAllText(Path.Combine(package, "ICE-Hintergrundbilder", "Bild.jpg"), "bild")
        IO.File.WriteAllText(Path.Combine(package, "ICE.Neu.dll"), "dll")
        ZipFile.CreateFromDirectory(package, Path.Combine(served, "PartialUpdate", "Programm.zip"))

        Dim log As String = RunUpdater("2.1.0.0|True|Faster expanding.", "en-US", "Update of ICE completed successfully.")
        Assert.Equal("hilfe", IO.File.ReadAllText(Path.Combine(docs, "ICE-Archiv Hilfe de-DE", "Kapitel", "Hilfe.zip")))
        Assert.Equal("bild", IO.File.ReadAllText(Path.Combine(docs, "ICE-Hintergrundbilder", "Bild.jpg")))
        Assert.Contains("Not needed to update the folder:" & vbCrLf & Path.Combine(docs, "ICE-Archive Help en-US"), log)
        Assert.Equal("dll", IO.File.ReadAllText(Path.Combine(app, "ICE.Neu.dll")))
        Assert.False(Directory.Exists(Path.Combine(temp, "ICE-Update")))
        Assert.True(IO.File.Exists(mainProgram & ".started.txt"))
        Assert.EndsWith("Update of ICE completed successfully.", log)
    End Sub

    <Fact>
    Public Sub FullSetupIsDownloadedAndStartedInGerman()
        ' Only the setup is served and Version.txt says False, so the setup must be downloaded
        ' into temp/ICE-Update and started from there, with German log texts.
        IO.File.Copy(Setting("StandIn"), Path.Combine(served, "ICE - Ideal Clipboard Expander_Setup.exe"))
        Dim log As String = RunUpdater("2.2.0.0|False|Alles neu.", "de-DE", "Update des ICE erfolgreich abgeschlossen.")
        Dim setup As String = Path.Combine(temp, "ICE-Update", "ICE - Ideal Clipboard Expander_Setup.exe")
        Assert.Contains("Update-Art: ""Komplett-Setup""", log)
        Assert.Contains("Programmstart: erfolgreich", log)
        Assert.True(IO.File.Exists(setup & ".started.txt"))
        Assert.EndsWith("Update des ICE erfolgreich abgeschlossen.", log)
    End Sub

    <Fact>
    Public Sub BrokenPackageEndsWithErrorsAndKeepsTheWindowOpen()
        ' Text that is not a zip makes unpacking fail, so the main program must not be restarted.
        IO.File.WriteAllText(Path.Combine(served, "PartialUpdate", "Programm.zip"), "no zip")
        Dim stayedOpen As Boolean
        Dim log As String = RunUpdater("2.1.0.0|True|Faster expanding.", "en-US", "Update of ICE completed with errors!", stayedOpen)
        Assert.Contains("Error while Unpacking partial update package!", log)
        Assert.False(IO.File.Exists(mainProgram & ".started.txt"))
        Assert.EndsWith("Update of ICE completed with errors!", log)
        Assert.True(stayedOpen)
    End Sub
End Class
